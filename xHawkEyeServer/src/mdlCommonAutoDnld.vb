Imports ClassLibrary.mdlCommon

Public Module mdlCommonAutoDnld

    Public g_ofrmPrevTradingDay As frmPrevTradingDay

    Public Enum eProcessType
        Scripmaster = 1 ' AutoDnldType
        Span = 2
        Other = 0
    End Enum
    Public Enum eProcessStatus
        Pending = 0
        FileNotFound = 1
        FileAvailable = 2
        DownloadStarted = 3
        ErrorinDownloading = 4
        DownloadDone = 5
        WaitingforPrevious = 6
        ExtractCompleted = 7
        ExtractError = 8
        ExtractedFileNotFound = 9
        UploadStarted = 10
        UploadError = 11
        UploadCompleted = 12
        DBActionStarted = 13
        DBActionCompleted = 14
        DBActionFailed = 15
        Complete = 20
        ExecutedTodayDone = 21
        ExecutedTodayWithError = 22
    End Enum
    'System:1-Perform Action ; 2-Dwnld ; 3-Dont Dwnld
    'User:"": add via right click ; Null : folder not exist
    Public Enum SysOrUser
        User = 0
        System_PerformAction = 1
        System_Dwnld = 2
        System_DontDwnld = 3
    End Enum
    'for the UpdateProcess table
    Public Enum eFileStatus
        FileNotRequired = 0
        FileNotAvailable = 1
        FileAvailable = 2
    End Enum
    Public Enum FileStatus
        NotAvailable
        FileInDownloadProcess
        Available
        ErrorInFile
        Uploaded
    End Enum

    Public g_oGblVars As stGblVars
    Public g_sDnPath As String = Application.StartupPath & "\Downloads\"

    Public Structure stGblVars
        Dim DownloadPath As String
        Dim ConnString As String
        Dim oInterNetSetting As stInternetSettings
    End Structure
    Public Structure stInternetSettings
        Dim ProxyIP As String
        Dim ProxyPort As Integer
        Dim ProxyUserName As String
        Dim ProxyPwd As String
    End Structure
    Public Sub ChkSpanSpreadExists()
        Try
            Dim aClsADO As New ClassLibrary.clsADO
            Dim sSql As String = "SELECT Name FROM sysobjects WITH(NOLOCK) WHERE Name='SPAN_Spread'"
            Dim dt As DataTable = aClsADO.GetDataTable(sSql, g_sConnStr)
            If IsNothing(dt) OrElse dt.Rows.Count < 1 Then
                gblPref.SPANSpreadExist = False
            Else
                gblPref.SPANSpreadExist = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


End Module
