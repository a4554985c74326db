' Wraps database access for the application, holding one connection string that the constructor or
' the ConStr property sets and that every query method passes to a freshly created clsADO. Query
' methods either build a stored-procedure command, add any input parameters and read back a
' DataTable, or run inline SQL text through GetDataTable or ExecuteScalarQuery. Most methods catch
' exceptions, log them with ErrorLog and return a preset or default value (empty table, False,
' empty string, Nothing) rather than throwing. Status methods pack their outcome into a
' FuncResponse, setting bStatus and a readable Msg. The connection string must be set before any
' query runs.
Option Explicit On

Imports ClassLibrary.clsADO
Imports ClassLibrary.mdlCommon
Imports ClassLibrary.mdlStructure
Imports System.IO
Imports System.Runtime.Versioning
Imports UTIL.Util

Imports xHawkEyeStructures.mdlStructures
Imports xHawkEyeStructures.Custom
Imports xHawkEyeStructures.mdlFileImport

Public Class clsDAL
    ''' <summary>
    ''' Shared by every query method; only the constructor and ConStr write it.
    ''' </summary>
    Dim m_sConnStr As String
    Public Sub New(ByVal sConStr As String)
        Try
            m_sConnStr = sConStr
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Write-only, so the connection string can be replaced for later calls but never read back
    ''' through the class.
    ''' </summary>
    Public WriteOnly Property ConStr() As String
        Set(ByVal value As String)
            m_sConnStr = value
        End Set
    End Property

    ''' <summary>
    ''' Returns whatever CheckConnection reports for the current connection string; if that call
    ''' throws, the function keeps its Boolean default of False.
    ''' </summary>
    Public Function isDBAccessible() As Boolean
        Try
            Dim objADO = New clsADO
            With objADO
                isDBAccessible = .CheckConnection(m_sConnStr)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

#Region "Login & User Rights"
    ''' <summary>
    ''' Yields True only when the login procedure returns a row whose first column converts to an
    ''' integer of 1 or more, so a first value of 0 gives False. An unreachable database shows a
    ''' message box and returns False, and an exception shows a second message box, logs it and also
    ''' ends with False.
    ''' </summary>
    Public Function CheckLogin(ByVal sUserName As String, ByVal sPwd As String) As Boolean
        Try
            If isDBAccessible() Then
                Dim response As New FuncResponse
                Dim sSQL As String
                Dim objADO As clsADO
                Dim dt As DataTable
                sSQL = "Proc_SERVERUSERLOGIN"
                objADO = New clsADO
                With objADO
                    .BuildNewSQLCommand(sSQL)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@USERID", sUserName, ParameterDirection.Input)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@PWD", sPwd, ParameterDirection.Input)
                    dt = .GetDataTableFromSP(m_sConnStr)
                    ' With no rows, execution falls out of the With block and the function ends
                    ' with its default of False.
                    If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                        Return CInt(dt.Rows(0)(0)) >= 1
                    End If
                End With
            Else
                MsgBox("Unable to build db connection.")
                Return False
            End If
        Catch ex As Exception
            MsgBox(" Unable to Validate Login.")
            ErrorLog(ex)
        End Try
    End Function

    Public Function getServerUsrRights(sUserID As String) As String
        ' Preset so that an empty result or a caught exception both return an empty string.
        getServerUsrRights = ""
        Try
            Dim objADO = New clsADO
            With objADO
                Dim sSQL As String
                Dim dt As DataTable
                sSQL = "Proc_ServerUserRights"
                With objADO

                    .BuildNewSQLCommand(sSQL)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sUserID, ParameterDirection.Input)
                    dt = .GetDataTableFromSP(m_sConnStr)
                    If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                        ' Only the first row's Rights column is read; any further rows are
                        ' ignored.
                        getServerUsrRights = dt.Rows(0)("Rights").ToString
                    End If
                End With
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds one stMenu per row returned by the menu procedure. With no rows, or if the query
    ''' fails, the array is never allocated and Nothing is returned.
    ''' </summary>
    Public Function getServerMenus(sUserID As String) As stMenu()
        Try
            Dim objADO = New clsADO
            With objADO
                Dim sSQL As String
                Dim dt As DataTable
                sSQL = "Proc_ServerUserMenus"
                With objADO

                    .BuildNewSQLCommand(sSQL)
                    .AddParameterToSQLCommand(SqlDbType.VarChar, "@LoginID", sUserID, ParameterDirection.Input)
                    dt = .GetDataTableFromSP(m_sConnStr)
                    If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                        ' Sized to the row count, so three rows give indices 0 to 2.
                        ReDim getServerMenus(dt.Rows.Count - 1)
                        ' getServerMenus(i) would call this function again: fill the same array through a local.
                        Dim arrMenus() As stMenu = getServerMenus
                        For i As Integer = 0 To dt.Rows.Count - 1
                            arrMenus(i).Caption = Conv2Str(dt.Rows(i)("Caption"))
                            arrMenus(i).Name = Conv2Str(dt.Rows(i)("name"))
                            ' Seg and type are cast straight to their enums, so a value that
                            ' cannot convert throws. arrMenus and the return value refer to the
                            ' same array, so the caller then gets it partly filled.
                            arrMenus(i).Seg = CType(dt.Rows(i)("Seg"), ExchSegment)
                            arrMenus(i).Type = CType(dt.Rows(i)("type"), UploadCategory)
                            ' Param1 to Param10 are optional columns; IndexOf returns -1 when the
                            ' procedure omits one, and that field keeps its default.
                            If dt.Columns.IndexOf("Param1") <> -1 Then arrMenus(i).Param1 = Conv2Str(dt.Rows(i)("Param1"))
                            If dt.Columns.IndexOf("Param2") <> -1 Then arrMenus(i).Param2 = Conv2Str(dt.Rows(i)("Param2"))
                            If dt.Columns.IndexOf("Param3") <> -1 Then arrMenus(i).Param3 = Conv2Str(dt.Rows(i)("Param3"))
                            If dt.Columns.IndexOf("Param4") <> -1 Then arrMenus(i).Param4 = Conv2Str(dt.Rows(i)("Param4"))
                            If dt.Columns.IndexOf("Param5") <> -1 Then arrMenus(i).Param5 = Conv2Str(dt.Rows(i)("Param5"))
                            If dt.Columns.IndexOf("Param6") <> -1 Then arrMenus(i).Param6 = Conv2Str(dt.Rows(i)("Param6"))
                            If dt.Columns.IndexOf("Param7") <> -1 Then arrMenus(i).Param7 = Conv2Str(dt.Rows(i)("Param7"))
                            If dt.Columns.IndexOf("Param8") <> -1 Then arrMenus(i).Param8 = Conv2Str(dt.Rows(i)("Param8"))
                            If dt.Columns.IndexOf("Param9") <> -1 Then arrMenus(i).Param9 = Conv2Str(dt.Rows(i)("Param9"))
                            If dt.Columns.IndexOf("Param10") <> -1 Then arrMenus(i).Param10 = Conv2Str(dt.Rows(i)("Param10"))
                        Next
                    End If
                End With
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
#End Region

#Region "MarketContols"
    Public Function getSegAllowed() As Integer
        ' Stays 0 when the procedure returns no row or throws.
        getSegAllowed = 0
        Try
            Dim objADO = New clsADO
            With objADO
                Dim sSQL As String
                Dim dt As DataTable
                sSQL = "Proc_getServerUserRights"
                With objADO

                    .BuildNewSQLCommand(sSQL)
                    dt = .GetDataTableFromSP(m_sConnStr)
                    If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                        getSegAllowed = Conv2Int(dt.Rows(0)("SegAllowed"))
                    End If

                End With
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
#End Region

#Region "Notifier Prefrences"

    Public Function getDetails() As DataTable
        ' The empty table is what callers receive if the query throws.
        getDetails = New DataTable
        Try
            Dim objADO As ClassLibrary.clsADO
            objADO = New ClassLibrary.clsADO
            getDetails = objADO.GetDataTable("SELECT * FROM DETAILS WITH(NOLOCK)", m_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function isTblExists(ByVal sTblNm As String) As Boolean
        Try
            Dim objADO As ClassLibrary.clsADO
            objADO = New ClassLibrary.clsADO
            ' Left at the Boolean default of False when TableExists throws.
            isTblExists = objADO.TableExists(sTblNm, m_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function getNotifPrefData() As DataTable
        getNotifPrefData = New DataTable
        Try
            Dim objADO = New clsADO
            With objADO
                .BuildNewSQLCommand("PROC_GetNotifierPreferencesData")
                getNotifPrefData = .GetDataTableFromSP(m_sConnStr)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function getAutoSaveTime() As DataTable
        getAutoSaveTime = New DataTable
        Try
            Dim objADO = New clsADO
            With objADO
                .BuildNewSQLCommand("PROC_GETAUTOSAVETIME")
                getAutoSaveTime = .GetDataTableFromSP(m_sConnStr)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function getAlertPrefData() As DataTable
        getAlertPrefData = New DataTable
        Try
            Dim objADO = New clsADO()
            With objADO
                .BuildNewSQLCommand("PROC_GETALERTPREFRENCESDATA")
                getAlertPrefData = .GetDataTableFromSP(m_sConnStr)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Runs the span upload status procedure and hands back its table. The columns are read by
    ''' position: 0 is the label text, 1 is the file type and 2 is a date.
    ''' </summary>
    Public Function GetSpanStatus(ByVal dtLSData1 As DataTable) As DataTable
        Dim sMsg As String = ""
        Dim dtLStemp As DataTable
        Try
            Dim objADO = New clsADO
            With objADO
                .BuildNewSQLCommand("PROC_SPANUPLOADSTATUS")
                dtLStemp = .GetDataTableFromSP(m_sConnStr)
                If Not IsNothing(dtLStemp) AndAlso dtLStemp.Rows.Count >= 1 Then
                    sMsg = "LastSPAN "
                    For i As Integer = 0 To dtLStemp.Rows.Count - 1
                        Dim LsFileTime As String = String.Empty
                        Dim LsParaText As String = String.Empty
                        Dim LsFileType As String = String.Empty

                        LsFileTime = CDate(dtLStemp.Rows(i)(2)).ToString("dd-MMM-yyyy hh:mm:ss tt")
                        LsParaText = CStr(dtLStemp.Rows(i)(0))
                        LsFileType = CStr(dtLStemp.Rows(i)(1)).Trim
                        sMsg = sMsg & vbNewLine & LsParaText & ": " & LsFileType & " Date :" & LsFileTime.Trim & ""
                    Next

                Else
                    sMsg = "NO Span Details Found"
                End If
                ' dtLSData1 is ByVal, so this only changes the local copy. Callers see the table
                ' through the return value alone, and if the procedure call throws before this
                ' line they get back the table they passed in.
                dtLSData1 = dtLStemp
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return dtLSData1
    End Function

    Public Function GetLastBackupStatus() As FuncResponse
        Dim rStat As New FuncResponse
        Try
            Dim sSQL As String
            Dim objADO = New clsADO
            ' If no row has DBBackupStatus 'Success', MAX yields NULL and ISNULL substitutes 0.
            ' The date check below is what separates that fallback from a real backup date.
            sSQL = "SELECT  isnull(dbo.ntod(MAX(DataDate)),0)  DataDate FROM Databaselog WITH(NOLOCK) WHERE DBBackupStatus='Success' "
            Dim dt As DataTable
            dt = objADO.GetDataTable(sSQL, m_sConnStr)
            If Not IsNothing(dt) AndAlso dt.Rows.Count >= 1 Then
                ' Any date other than the fallback is reported as success, formatted day, short
                ' month name, year and a 24-hour time.
                If Not CDate(dt.Rows(0)(0)) = New Date(1900, 1, 1) Then
                    rStat.bStatus = True
                    rStat.Msg = CDate(dt.Rows(0)(0)).ToString("dd-MMM-yyyy HH:mm:ss")
                Else
                    rStat.bStatus = False
                    ' The same message is used when the fallback date comes back and when the
                    ' query returns no rows.
                    rStat.Msg = "Last Backup Found Not Found"
                End If
            Else
                rStat.bStatus = False
                rStat.Msg = "Last Backup Found Not Found"
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' bStatus is not set here, so it keeps whatever FuncResponse starts with.
            rStat.Msg = "DB Error: In getting last Backup Status "
        End Try

        Return rStat
    End Function

    Public Function GetMornProcStatus() As FuncResponse
        Dim rStat As New FuncResponse
        Try
            Dim sSQL As String
            Dim objADO = New clsADO
            sSQL = "Proc_GetMornProcStatus"
            Dim dt As DateTime
            ' The scalar result is converted to a DateTime on assignment.
            dt = objADO.ExecuteScalarQuery(sSQL, m_sConnStr)
            ' ToBinary of 0 matches the default DateTime (year 1, Kind Unspecified), and
            ' 1900-01-01 matches a zero SQL date; either one is read as the morning process not
            ' having run.
            If dt.ToBinary = 0 Or dt = New Date(1900, 1, 1) Then
                rStat.bStatus = False
                rStat.Msg = "not been run Today"
            Else
                rStat.bStatus = True
                ' Uses the 24-hour HH pattern, unlike the 12-hour hh with AM/PM used in
                ' GetSpanStatus.
                rStat.Msg = "Run earlier at " & dt.ToString("dd-MMM-yyyy HH:mm:ss")
            End If
        Catch ex As Exception
            ErrorLog(ex)
            rStat.Msg = "DB Error: In getting Morning Process Status "
        End Try
        Return rStat
    End Function

    Public Function GetFOStatus() As FuncResponse
        Dim rStat As New FuncResponse
        Try
            Dim sSQL As String
            Dim objADO = New clsADO
            ' Style 113 in SQL Server's CONVERT gives day, month name, four-digit year and a
            ' 24-hour time with milliseconds, cut to 20 characters by varchar(20).
            sSQL = "select convert(varchar(20),max(UpdatedOn),113) from settlementratebase(nolock)"
            Dim sDT As String
            sDT = objADO.ExecuteScalarQuery(sSQL, m_sConnStr)
            rStat.Msg = " LAST UPDATED ON : " & sDT
            ' Success means only that the query did not throw; the text is shown as returned.
            rStat.bStatus = True
        Catch ex As Exception
            ' This method does not log the exception; the failure shows up only through bStatus
            ' and Msg.
            rStat.bStatus = False
            rStat.Msg = " NOT UPDATED "
        End Try
        Return rStat
    End Function

    Public Function GetScripMasterStatus() As FuncResponse
        Dim rStat As New FuncResponse
        Try
            Dim objADO = New clsADO
            Dim sRetMsg As String = ""

            objADO.BuildNewSQLCommand("PROC_SCRIPMASTERUPLOADSTATUS")
            Dim rStatus As DataTable = objADO.GetDataTableFromSP(m_sConnStr)
            If Not IsNothing(rStatus) AndAlso rStatus.Rows.Count >= 1 Then
                For i = 0 To rStatus.Rows.Count - 1
                    ' Each row becomes "column0:-column1" followed by a newline, so rows (A, done)
                    ' and (B, pending) give "A:-done", then "B:-pending", each on its own line.
                    sRetMsg = sRetMsg & rStatus.Rows(i)(0).ToString & ":-" & rStatus.Rows(i)(1).ToString & vbNewLine
                Next
                rStat.bStatus = True
                rStat.Msg = sRetMsg
            Else
                rStat.bStatus = False
                rStat.Msg = "ScripMaster Files Not Uploaded Today"
            End If

        Catch ex As Exception
            ' The exception is logged, but Msg and bStatus are left unset.
            ErrorLog(ex)
        End Try
        Return rStat

    End Function
#Region "Active Client Cache Data"

    Public Function getLoginEntityIds() As DataTable
        getLoginEntityIds = New DataTable
        Try
            Dim objADO = New clsADO
            With objADO
                .BuildNewSQLCommand("Proc_getLoginEntityIds")
                getLoginEntityIds = .GetDataTableFromSP(m_sConnStr)
            End With
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Looks up FileImport rows for the group and type, ordered by sequence, and reports whether
    ''' the file named in the first row exists on the machine running this code. No rows, a Nothing
    ''' table or an exception all give False.
    ''' </summary>
    Public Function CanShowSpanupload(ByVal m_sFileGroup As String, ByVal m_sFileType As String) As Boolean
        Try
            Dim objADO = New clsADO
            ' Doubling single quotes keeps each value inside its SQL string literal, so a'b is
            ' sent as a''b.
            Dim sSQL As String = "SELECT FileType, FileName, TableName, Description,IgnoreFirstLine,FileType FROM FileImport WITH (NOLOCK) WHERE FileGroup='" & Replace(m_sFileGroup, "'", "''") & "' AND FileType='" & Replace(m_sFileType, "'", "''") & "' ORDER BY sequence"
            Dim dtSrc As DataTable
            dtSrc = objADO.GetDataTable(sSQL, m_sConnStr)
            If dtSrc IsNot Nothing Then
                For i As Integer = 0 To dtSrc.Rows.Count - 1
                    ' Returns during the first pass of the loop, so only the lowest-sequence row
                    ' is checked.
                    Return File.Exists(dtSrc.Rows(i)("FileName").ToString)
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

#End Region

#Region "Exposure Margin"
    ''' <summary>
    ''' Returns the ordinary and additional exposure margin for each script name.
    ''' </summary>
    Public Function getExpMgn() As DataTable
        getExpMgn = New DataTable
        Try
            Dim objADO As ClassLibrary.clsADO
            objADO = New ClassLibrary.clsADO
            Dim sSQL As String = "SELECT ScripName, ExposureMgn, AddExpMgn  FROM ExposureMargin WITH (NOLOCK) "
            getExpMgn = objADO.GetDataTable(sSQL, m_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    Public Function getExpMgnBSE() As DataTable
        getExpMgnBSE = New DataTable
        Try
            Dim objADO As ClassLibrary.clsADO
            objADO = New ClassLibrary.clsADO
            ' Unlike getExpMgn, it trims trailing spaces from the name, keeps the Scripname alias
            ' and has no AddExpMgn column.
            Dim sSQL As String = "SELECT RTRIM(ScripName) Scripname, ExposureMgn FROM ExposureMarginBSE WITH (NOLOCK) "
            getExpMgnBSE = objADO.GetDataTable(sSQL, m_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
#End Region

#Region "Data Upload"
    ''' <summary>
    ''' Runs the same FileImport lookup as CanShowSpanupload but returns the whole ordered table
    ''' instead of checking a file on disk.
    ''' </summary>
    Public Function getGridData(ByVal sFileGroup As String, ByVal sFileType As String) As DataTable
        getGridData = New DataTable
        Try
            Dim objADO = New clsADO
            Dim sSQL As String = "SELECT FileType, FileName, TableName, Description,IgnoreFirstLine,FileType" & _
                        " FROM FileImport WITH (NOLOCK)" & _
                        " WHERE FileGroup='" & Replace(sFileGroup, "'", "''") & "' AND FileType='" & Replace(sFileType, "'", "''") & "'" & _
                        " ORDER BY sequence"
            getGridData = objADO.GetDataTable(sSQL, m_sConnStr)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
#End Region

    Public Function SendAlertToClient(ByVal streq As AlertMessage_Data) As FuncResponse
        SendAlertToClient = New FuncResponse
        Try
            Dim objADO As New clsADO
            objADO.BuildNewSQLCommand("Proc_AlertMsgToClient")
            ' @TimeOfSend is added only when the procedure declares it, so the call works whether
            ' or not the procedure takes that parameter.
            If mdlCommon.isParameterExists("Proc_AlertMsgToClient", "@TimeOfSend", m_sConnStr) Then objADO.AddParameterToSQLCommand(SqlDbType.Int, "@TimeOfSend", streq._TimeOfSend, ParameterDirection.Input)
            Dim dt = objADO.GetDataTableFromSP(m_sConnStr)
            If dt IsNot Nothing Then
                ' Any non-Nothing table counts as success, even an empty one; callers read the
                ' rows from oRetObject.
                SendAlertToClient.bStatus = True
                SendAlertToClient.oRetObject = dt
            Else
                ' bStatus is not set on this path or on the exception path; only oRetObject is
                ' cleared.
                SendAlertToClient.oRetObject = Nothing
            End If
        Catch ex As Exception
            ErrorLog(ex)
            SendAlertToClient.oRetObject = Nothing
        End Try
    End Function

End Class
