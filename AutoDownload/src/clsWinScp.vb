' Downloads one file from an FTPS server through WinSCP, filling date tokens in the source and
' destination paths before fetching. StartDownload starts two threads that are ordered only by
' m_waitObject. GetRightURL resolves the URL with AssignDt and checks the file with
' FileExistsOnServer, optionally stepping back a day at a time, then signals. PerformDownload
' waits for that signal and then fetches with the session the check left open. Outcomes reach the
' caller as events, and m_bDnldCompletedEvtCalled lets only the first of the session handler and
' PerformDownload report one. Date and HasDate must be set before StartDownload.
Imports ClassLibrary.mdlCommon
Imports System.Text.RegularExpressions
Imports System.IO
Imports System

Public Class clsWinScp
    ''' <summary>
    ''' Source template: host, then "~", then the remote path, which may hold &lt;&lt;format&gt;&gt;
    ''' date tokens and "*" wildcards.
    ''' </summary>
    Private m_sRawURL As String
    ''' <summary>
    ''' Local save path template; AssignDt fills its &lt;&lt;format&gt;&gt; tokens, and its
    ''' directory part is reused when a wildcard match supplies the file name.
    ''' </summary>
    Private m_sRawSaveTo As String
    Private m_uriSource As Uri
    ''' <summary>
    ''' m_iCurrBytes is set by the progress handler and m_iPrevBytes by DownloadProgress; together
    ''' they give the speed shown on each timer tick.
    ''' </summary>
    Private m_iCurrBytes, m_iPrevBytes As Long
    ''' <summary>
    ''' Start of the download in DateTime ticks (100 ns units), set by StartDownload.
    ''' </summary>
    Private m_StartTime As Long
    Private m_bDwnldStarted As Boolean
    ''' <summary>
    ''' Set once an outcome has been raised by either session_FileTransferred or PerformDownload, so
    ''' the caller gets a single completion or failure.
    ''' </summary>
    Private m_bDnldCompletedEvtCalled As Boolean = False
    ''' <summary>
    ''' Resolved source URL after date tokens are filled and any step back to an earlier day.
    ''' </summary>
    Private m_sURL As String = String.Empty
    ''' <summary>
    ''' Resolved local path; FileExistsOnServer either fills it from a wildcard match or clears it
    ''' so that PerformDownload builds it from the template.
    ''' </summary>
    Private m_sSaveTo As String = String.Empty
    Private m_sUserName As String = String.Empty
    Private m_sPwd As String = String.Empty
    Private m_sKey As String = String.Empty
    Private m_iUseProxy As Int16 = 0
    Private m_sProxyIP As String = String.Empty
    Private m_iProxyPort As Integer = 0
    Private m_sProxyUserName As String = String.Empty
    Private m_sProxyPwd As String = String.Empty
    Private m_sUserID As String = String.Empty
    ''' <summary>
    ''' Set by a wildcard match in FileExistsOnServer: the matched remote file name and, below, its
    ''' full remote path.
    ''' </summary>
    Private m_sFileName As String = String.Empty
    Private m_sProperPath As String = String.Empty

    ''' <summary>
    ''' WithEvents makes the Handles clauses below follow each new Session assigned here, including
    ''' the one created for every existence check.
    ''' </summary>
    Private WithEvents m_session As WinSCP.Session

    Private m_iHasDate As Integer = 0
    Public Property [Date]() As DateTime
        '  determines if download is to be made for which date 
        Get
            Return m_Date
        End Get
        Set(ByVal value As DateTime)
            ' HasDate 0 or 1 stores the date as given; any other value shifts it by that many
            ' days, so HasDate -2 moves it two days earlier. HasDate must be set before Date for
            ' the shift to apply.
            If m_iHasDate = 0 OrElse m_iHasDate = 1 Then
                m_Date = value
            Else
                m_Date = value.AddDays(m_iHasDate)
            End If
        End Set
    End Property
    Private m_Date As DateTime
    Private m_bLook4PrevDt As Boolean
    Public Property Look4PrevDt() As Boolean
        Get
            Return m_bLook4PrevDt
        End Get
        Set(ByVal value As Boolean)
            m_bLook4PrevDt = value
        End Set
    End Property
    Public Property HasDate() As Integer
        Get
            Return m_iHasDate
        End Get
        Set(ByVal value As Integer)
            m_iHasDate = value
        End Set
    End Property
    Public ReadOnly Property URLFileName() As String
        Get
            If Not m_uriSource Is Nothing Then
                ' Text after the last slash of the URI path, so a path ending in /data/a.zip
                ' yields a.zip.
                Return m_uriSource.AbsolutePath.Substring(m_uriSource.AbsolutePath.LastIndexOf("/") + 1)
            ElseIf m_sSaveTo <> "" Then
                ' Otherwise the local file name after the last backslash, so C:\dl\a.zip yields
                ' a.zip.
                Return m_sSaveTo.Substring(m_sSaveTo.LastIndexOf("\") + 1)
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public Property UseProxy() As Boolean
        Get
            Return m_iUseProxy = 1
        End Get
        Set(ByVal value As Boolean)
            ' Stored as Int16 1 or 0, the same encoding the proxy constructors take.
            m_iUseProxy = Conv2Int16(IIf(value, 1, 0))
        End Set
    End Property

    Public Event EchoStatus(ByVal Key As String, ByVal sMsg As String)
    Public Event EchoProgress(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Integer, ByVal BytesRecd As Integer)
    Public Event DownloadCancelled(ByVal Key As String, ByVal sFile As String)
    Public Event DownloadCompleted(ByVal Key As String, ByVal sFile As String)
    Public Event InvalidCredentials(ByVal Key As String)
    Public Event FileNotFound(ByVal Key As String)
    Public Event EchoError(ByVal ex As Exception, ByVal Key As String)

    Public ReadOnly Property DownloadStarted() As Boolean
        Get
            DownloadStarted = m_bDwnldStarted
        End Get
    End Property

    ''' <summary>
    ''' Only records settings; nothing connects until StartDownload. The user name and password are
    ''' the FTP credentials that FileExistsOnServer sends.
    ''' </summary>
    Public Sub New(ByVal sDwnldAddr As String, ByVal sSaveTo As String, ByVal sKey As String, ByVal sUserName As String, ByVal sPwd As String)
        Try
            m_sRawURL = sDwnldAddr
            m_sRawSaveTo = sSaveTo
            m_bDwnldStarted = False
            m_sKey = sKey
            m_sUserName = sUserName
            m_sPwd = sPwd
            RaiseEvent EchoStatus(m_sKey, "Download initialized")
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    ''' <summary>
    ''' Takes proxy settings and a user ID but no FTP credentials, which stay empty strings.
    ''' </summary>
    Public Sub New(ByVal sDwnldAddr As String, ByVal sSaveTo As String, ByVal sKey As String, ByVal sProxyIP As String, ByVal iProxyPort As Integer, ByVal sProxyUserName As String, ByVal sProxyPwd As String, ByVal sUserID As String, ByVal iUseProxy As Int16)
        Try
            m_sRawURL = sDwnldAddr
            m_sRawSaveTo = sSaveTo
            m_bDwnldStarted = False
            m_sKey = sKey
            m_iUseProxy = iUseProxy
            m_sProxyIP = sProxyIP
            m_iProxyPort = iProxyPort
            m_sProxyUserName = sProxyUserName
            m_sProxyPwd = sProxyPwd
            m_sUserID = sUserID
            RaiseEvent EchoStatus(m_sKey, "Download initialized")
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    ''' <summary>
    ''' Proxy settings plus FTP credentials; proxy use defaults to 1.
    ''' </summary>
    Public Sub New(ByVal sDwnldAddr As String, ByVal sSaveTo As String, ByVal sKey As String, ByVal sProxyIP As String, ByVal iProxyPort As Integer, ByVal sProxyUserName As String, ByVal sProxyPwd As String, ByVal sUserID As String, ByVal sUserName As String, ByVal sPwd As String, Optional ByVal iUseProxy As Int16 = 1)
        Try
            m_sRawURL = sDwnldAddr
            m_sRawSaveTo = sSaveTo
            m_bDwnldStarted = False
            m_sKey = sKey
            m_iUseProxy = iUseProxy
            m_sProxyIP = sProxyIP
            m_iProxyPort = iProxyPort
            m_sProxyUserName = sProxyUserName
            m_sProxyPwd = sProxyPwd
            m_sUserID = sUserID
            m_sUserName = sUserName
            m_sPwd = sPwd
            RaiseEvent EchoStatus(m_sKey, "Download initialized")
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    ''' <summary>
    ''' Timer tick handler that reports the time since StartDownload and the speed from the last
    ''' progress event.
    ''' </summary>
    Public Sub DownloadProgress(ByVal sender As Object, ByVal e As Microsoft.Win32.TimerElapsedEventArgs)
        Try
            Dim sElapsedTime, sSpeed As String
            Dim ts As TimeSpan = TimeSpan.FromTicks(Now.Ticks - m_StartTime)
            sElapsedTime = "Elapsed Time: " & String.Format("{0:00}:{1:00}:{2:00}", ts.TotalHours, ts.Minutes, ts.Seconds)
            ' The bytes per second the session last reported (session_FileTransferProgress puts them
            ' past m_iPrevBytes). 250000 bytes gives "250.00 KB/s".
            Dim iCurrentBytes As Long = m_iCurrBytes - m_iPrevBytes
            sSpeed = "Speed: " & (iCurrentBytes / 1000).ToString("#.00") & " KB/s"
            ' Moving the base forward means that if no progress event arrives before the next
            ' tick, the difference is 0 and the speed shows as .00 KB/s.
            m_iPrevBytes = m_iCurrBytes
            RaiseEvent EchoStatus(m_sKey, sElapsedTime & vbCrLf & sSpeed)
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    Public Sub StartDownload()

        Try
            ' Counters are reset before the threads start so the first tick measures from zero.
            m_StartTime = Now.Ticks
            m_iCurrBytes = 0
            m_iPrevBytes = 0
            ' A fresh, unsignalled handle on each call; PerformDownload blocks on it until
            ' GetRightURL has settled the URL and whether the file exists.
            m_waitObject = New System.Threading.ManualResetEvent(False)
            ' Both threads run at once, so PerformDownload reads m_sURL, m_bFileExists and the
            ' open m_session only after the signal.
            Dim thGetURL As System.Threading.Thread = New System.Threading.Thread(AddressOf GetRightURL)
            thGetURL.Start()
            Dim thDownload As System.Threading.Thread = New System.Threading.Thread(AddressOf PerformDownload)
            thDownload.Start()

        Catch ex As Exception
            m_bDwnldStarted = False
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    Private Sub GetRightURL()
        Try
            ' Each pass checks one day, and on a miss Look4PrevDt steps back one day. Starting at
            ' day D, it checks D through D-4; the fifth miss leaves i at 6 and exits with
            ' m_bFileExists False, so PerformDownload raises FileNotFound.
            Dim sTemp As String = AssignDt(m_sRawURL, m_Date)
            Dim i As Integer = 1
            Do While True
                RaiseEvent EchoStatus(m_sKey, "Checking if " & sTemp & " exists")
                m_bFileExists = FileExistsOnServer(sTemp)
                If Not m_bFileExists AndAlso m_bLook4PrevDt Then
                    ' m_Date itself moves back, so the save path PerformDownload builds uses the
                    ' day that was found.
                    m_Date = DateAdd(DateInterval.Day, -1, m_Date)
                    sTemp = AssignDt(m_sRawURL, m_Date)
                    ' Every check opens its own session, so the one that missed is closed before
                    ' the next.
                    m_session.Close()
                    i += 1
                    If i > 5 Then Exit Do
                Else
                    Exit Do
                End If
            Loop

            m_sURL = sTemp
            RaiseEvent EchoStatus(m_sKey, "Starting download for " & sTemp)
            m_waitObject.Set()
        Catch ex As Exception
            ErrorLog(ex)
            ' Signalling on failure too keeps PerformDownload from waiting forever; it then acts
            ' on m_bFileExists as last set.
            m_waitObject.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Failures WinSCP reports here go to the caller as status text only.
    ''' </summary>
    Private Sub session_Failed(ByVal sender As Object, ByVal e As WinSCP.FailedEventArgs) Handles m_session.Failed
        Try
            If Not IsNothing(e.Error) Then
                RaiseEvent EchoStatus(m_sKey, e.Error.ToString)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Sub PerformDownload()
        Try
            m_waitObject.WaitOne()
            Dim sPath As String
            If m_bFileExists Then
                ' Remote path is the text after the first "~", matching how FileExistsOnServer
                ' split the URL.
                sPath = m_sURL.Substring(m_sURL.IndexOf("~") + 1)
                ' A wildcard match supplies the exact remote path.
                If m_sProperPath <> "" Then
                    sPath = m_sProperPath
                ElseIf m_sFileName <> "" Then
                    ' Otherwise the template's directory plus the matched name; getPath keeps the
                    ' trailing separator.
                    sPath = getPath(sPath) + m_sFileName
                End If
                ' Empty after a plain existence check, so it is filled from the save template
                ' using m_Date, which may have moved back.
                If m_sSaveTo = "" Then m_sSaveTo = AssignDt(m_sRawSaveTo, m_Date)
                Dim options As New WinSCP.TransferOptions
                options.TransferMode = WinSCP.TransferMode.Binary
                Dim transferResult As WinSCP.TransferOperationResult
                ' False keeps the remote file. The session opened by FileExistsOnServer is reused,
                ' and session_FileTransferred may raise the outcome while this call runs.
                transferResult = m_session.GetFiles(sPath, m_sSaveTo, False, options)
                ' Throw on any error
                transferResult.Check()
                ' Print results
                For Each transfer As WinSCP.TransferEventArgs In transferResult.Transfers
                    Console.WriteLine("Download of {0} succeeded", transfer.FileName)
                Next
                ' Skipped when session_FileTransferred has already reported, so the caller sees
                ' one DownloadCompleted.
                If Not m_bDnldCompletedEvtCalled Then
                    RaiseEvent EchoStatus(m_sKey, "Downloading " & URLFileName)
                    m_bDnldCompletedEvtCalled = True
                    RaiseEvent DownloadCompleted(m_sKey, m_sSaveTo)
                End If
                m_session.Close()
            Else
                RaiseEvent FileNotFound(m_sKey)
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ' A failure that no transfer event has reported yet (the session dropped in GetFiles) still
            ' reaches the caller, which waits for one outcome per download.
            If Not m_bDnldCompletedEvtCalled Then RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    Public Sub CancelDownload()
        Try
            ' Before any existence check m_session is Nothing, and the resulting exception is
            ' reported through EchoError.
            m_session.Abort()
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    Private Sub session_FileTransferProgress(ByVal sender As Object, ByVal e As WinSCP.FileTransferProgressEventArgs) Handles m_session.FileTransferProgress
        Try
            ' FileProgress and OverallProgress are fractions (0 to 1) and CPS is bytes per second; the
            ' event carries no byte counts, so the bar gets the file's percentage and the byte totals
            ' go as 0 (not known). DownloadProgress reads the speed as the bytes past m_iPrevBytes.
            m_iCurrBytes = m_iPrevBytes + e.CPS
            ' A FileProgress of 0.5 gives 50.
            RaiseEvent EchoProgress(m_sKey, Conv2Int(e.FileProgress * 100), 0, 0)
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    Private Sub session_FileTransferred(sender As System.Object, e As WinSCP.TransferEventArgs) Handles m_session.FileTransferred
        Try
            ' Shares the flag with PerformDownload, so only the first outcome reaches the caller.
            If Not m_bDnldCompletedEvtCalled Then
                m_bDnldCompletedEvtCalled = True
                ' Any error with a non-empty message is reported as a cancellation; a transfer
                ' without an error reports DownloadCompleted with the local path.
                If Not IsNothing(e.Error) AndAlso e.Error.Message <> "" Then
                    RaiseEvent DownloadCancelled(m_sKey, m_sSaveTo)
                ElseIf Not e.Error Is Nothing Then
                    If e.Error.Message.StartsWith("The remote server returned an error: (404) Not Found.") Then
                        RaiseEvent FileNotFound(m_sKey)
                    Else
                        RaiseEvent EchoError(e.Error, m_sKey)
                    End If
                Else
                    RaiseEvent DownloadCompleted(m_sKey, m_sSaveTo)
                End If
            End If
        Catch ex As Exception
            ErrorLog(ex)
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    Private Sub session_OutputDataReceived(ByVal sender As Object, ByVal e As WinSCP.OutputDataReceivedEventArgs) Handles m_session.OutputDataReceived
        ' Passes each line of WinSCP's output through as status text.
        RaiseEvent EchoStatus(m_sKey, e.Data)
    End Sub

    ''' <summary>
    ''' Fills &lt;&lt;...&gt;&gt; tokens in a template from dt. Because Regex.Split uses a capturing
    ''' group, the tokens stay as their own elements, so only they are replaced and the other text
    ''' is joined back unchanged.
    ''' </summary>
    Private Function AssignDt(ByVal sText As String, ByVal dt As DateTime) As String
        Try
            Dim sResult As String() = Regex.Split(sText, "(<<.*?>>)")
            For i As Integer = 0 To sResult.Length - 1
                If sResult(i) = "<<FINSTART>>" Then
                    ' FINSTART and FINEND give the years that open and close a year running from
                    ' March. For a day in month 3 or later of year N they give N and N+1; for
                    ' January or February they give N-1 and N.
                    If Month(dt) >= 3 Then
                        sResult(i) = dt.ToString(Regex.Replace(sResult(i), "<<|>>", "").Replace("FINSTART", "yyyy")).ToUpper
                    Else
                        sResult(i) = Conv2Str(Conv2Int(dt.ToString(Regex.Replace(sResult(i), "<<|>>", "").Replace("FINSTART", "yyyy")).ToUpper) - 1)
                    End If
                ElseIf sResult(i) = "<<FINEND>>" Then
                    If Month(dt) >= 3 Then
                        sResult(i) = Conv2Str(Conv2Int(dt.ToString(Regex.Replace(sResult(i), "<<|>>", "").Replace("FINEND", "yyyy")).ToUpper) + 1)
                    Else
                        sResult(i) = dt.ToString(Regex.Replace(sResult(i), "<<|>>", "").Replace("FINEND", "yyyy")).ToUpper
                    End If
                ElseIf sResult(i).StartsWith("<<") Then
                    ' Any other token is a .NET date format string; uppercasing makes month names
                    ' capital, so MMM gives JAN rather than Jan under English culture.
                    sResult(i) = dt.ToString(Regex.Replace(sResult(i), "<<|>>", "")).ToUpper
                End If
            Next
            AssignDt = String.Join("", sResult)
        Catch ex As Exception
            ErrorLog(ex)
            ' Empty on failure, which the caller cannot tell apart from an empty template.
            AssignDt = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the text up to and including the last / or \, so dir/sub/f.txt gives dir/sub/; with
    ''' no separator, the whole input comes back.
    ''' </summary>
    Private Function getPath(ByVal sFilePath As String) As String
        Dim sReturnValue As String = ""
        Try
            Dim iPos As Integer = Replace(sFilePath, "/", "\").LastIndexOf("\")
            If iPos <> -1 Then
                sReturnValue = sFilePath.Substring(0, iPos + 1)
            Else
                sReturnValue = sFilePath
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
        Return sReturnValue
    End Function

    Private Function FileExistsOnServer(ByVal sURL As String) As Boolean
        Try
            Dim sessionOptions As New WinSCP.SessionOptions
            Dim sHostName As String = String.Empty
            Dim sFilePath As String = String.Empty
            With sessionOptions
                .Protocol = WinSCP.Protocol.Ftp
                If sURL.IndexOf("~") > 0 Then
                    sHostName = sURL.Substring(0, sURL.IndexOf("~")).Replace("https://", "")
                    sFilePath = sURL.Substring(sURL.IndexOf("~") + 1)
                Else
                    sHostName = sURL
                End If
                .HostName = sHostName
                .UserName = m_sUserName
                .Password = m_sPwd
                .FtpSecure = WinSCP.FtpSecure.Implicit
                .PortNumber = 990
            End With

            m_session = New WinSCP.Session
            m_session.Open(sessionOptions)

            Dim options As New WinSCP.TransferOptions
            options.TransferMode = WinSCP.TransferMode.Binary

            ' A "*" switches to listing: the file part becomes a VB Like pattern matched against
            ' the names in the directory.
            If sURL.IndexOf("*") > 0 Then
                Dim sTemp As String = sFilePath.Substring(0, sFilePath.LastIndexOf("/"))
                Dim dirInfo As WinSCP.RemoteDirectoryInfo
                Dim sDirectoryName As String = ""
                Dim sFileSearchString As String = ""
                ' Get list of files in the directory
                If sTemp.IndexOf("*") > 0 Then
                    Dim sParentDir As String = sTemp.Substring(0, sTemp.LastIndexOf("/"))
                    Dim dirParentInfo As WinSCP.RemoteDirectoryInfo = m_session.ListDirectory(sParentDir)
                    For i As Integer = 0 To dirParentInfo.Files.Count - 1
                        If dirParentInfo.Files(i).IsDirectory AndAlso m_Date.ToString("MMMM").ToUpper.Contains(dirParentInfo.Files(i).Name.ToUpper) Then
                            sDirectoryName = dirParentInfo.Files(i).FullName
                            sFileSearchString = sFilePath.Substring(sFilePath.LastIndexOf("/") + 1)
                            Exit For
                        End If
                    Next
                Else
                    sDirectoryName = sTemp
                    sFileSearchString = sFilePath.Substring(sFilePath.LastIndexOf("/") + 1)
                End If
                dirInfo = m_session.ListDirectory(sDirectoryName)

                For i As Integer = 0 To dirInfo.Files.Count - 1
                    Dim fileInfo As WinSCP.RemoteFileInfo = dirInfo.Files(i)
                    ' The first matching name wins; it fixes the remote path and the local path,
                    ' keeping the save template's directory and using the server's file name.
                    If fileInfo.Name Like sFileSearchString Then
                        Dim sSaveDir As String = getPath(m_sRawSaveTo)
                        m_sFileName = dirInfo.Files(i).Name
                        m_sSaveTo = sSaveDir + dirInfo.Files(i).Name
                        m_sProperPath = sDirectoryName & "/" & m_sFileName
                        Return True
                    End If
                Next
            Else
                Dim bRtn As Boolean = m_session.FileExists(sFilePath)
                ' Clearing makes PerformDownload rebuild the save path from the template for the
                ' date found.
                If bRtn Then m_sSaveTo = ""
                Return bRtn
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Shows a modal save dialog and returns the chosen path, or an empty string when the dialog is
    ''' cancelled or fails; the default filter lists all files.
    ''' </summary>
    Public Function SelectFileToSaveTo(Optional ByVal sFilter As String = "") As String
        Try
            Dim saveDialog As New SaveFileDialog
            If sFilter = String.Empty Then
                sFilter = "All Files (*.*)|*.*"
            End If
            saveDialog.Filter = sFilter
            saveDialog.Title = "Specify File Name to Save to .."
            If saveDialog.ShowDialog = DialogResult.OK Then
                Return saveDialog.FileName
            End If
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Created by each StartDownload and set by GetRightURL on success and on failure.
    ''' </summary>
    Private m_waitObject As System.Threading.ManualResetEvent
    ''' <summary>
    ''' Written by GetRightURL before it sets m_waitObject and read by PerformDownload after
    ''' WaitOne.
    ''' </summary>
    Private m_bFileExists As Boolean
End Class
