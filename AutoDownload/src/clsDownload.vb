' Downloads one file whose address and save path may contain date formats written as <<format>>,
' such as <<yyyyMMdd>>, with optional proxy settings and progress reporting by key. StartDownload
' starts two threads that share a ManualResetEvent. GetRightURL fills in the dates, probes the
' server and can step the date back, and signals only when it has finished. PerformDownload waits
' for that signal and then starts an asynchronous WebClient download to the dated save path. The
' WebClient completion and progress handlers, plus the timer-driven DownloadProgress, turn results
' into events that carry m_sKey so that a caller can tell several downloads apart.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports ClassLibrary
Public Class clsDownload
#Region "variable declaration"
    Private m_sRawURL As String 'raw URL
    ''' <summary>
    ''' Save path template; AssignDt fills in its &lt;&lt;format&gt;&gt; parts with the date that
    ''' GetRightURL settles on.
    ''' </summary>
    Private m_sRawSaveTo As String
    Private m_uriSource As Uri
    Private m_iCurrBytes As Long
    Private m_iPrevBytes As Long
    ''' <summary>
    ''' Tick count taken in StartDownload; DownloadProgress measures elapsed time from it.
    ''' </summary>
    Private m_StartTime As Long
    Private m_bDwnldStarted As Boolean
    Private m_sURL As String = String.Empty
    Private m_sSaveTo As String = String.Empty
    Private m_sUserName As String = String.Empty
    Private m_sPwd As String = String.Empty
    Private m_sKey As String = String.Empty
    ''' <summary>
    ''' Stored as 1 or 0; only the value 1 counts as using a proxy, so any other Int16 passed to a
    ''' constructor reads as False.
    ''' </summary>
    Private m_iUseProxy As Int16 = 0
    Private m_sProxyIP As String = String.Empty
    Private m_iProxyPort As Int32 = 0
    Private m_sProxyUserName As String = String.Empty
    Private m_sProxyPwd As String = String.Empty
    Private m_sUserID As String = String.Empty
    Private WithEvents m_WebClient As Net.WebClient

    ''' <summary>
    ''' Day offset used by the Date setter; 0 and 1 both mean no shift.
    ''' </summary>
    Private m_iHasDate As Int32 = 0
    ''' <summary>
    ''' Set from the numeric suffix after "|" in the download address, and applied only to the date
    ''' parts AssignDt produces.
    ''' </summary>
    Private m_Case As eCase = eCase.None
    Private m_Date As DateTime
    Private m_bLook4PrevDt As Boolean
    ''' <summary>
    ''' Written by the GetRightURL thread and read by the PerformDownload thread only after
    ''' m_waitObject is signalled.
    ''' </summary>
    Private m_bFileExists As Boolean
    ''' <summary>
    ''' Created unsignalled in StartDownload; GetRightURL sets it and PerformDownload blocks on it,
    ''' which keeps the probe ahead of the download.
    ''' </summary>
    Private m_waitObject As Threading.ManualResetEvent
#End Region

#Region "Property declaration"
    Public ReadOnly Property DownloadStarted() As Boolean
        Get
            Return m_bDwnldStarted
        End Get
    End Property
    ''' <summary>
    ''' Set Date before StartDownload; GetRightURL may then move it back a day at a time to match
    ''' the file actually found.
    ''' </summary>
    Public Property [Date]() As DateTime
        Get
            Return m_Date
        End Get
        Set(ByVal value As DateTime)
            ' Any other HasDate value shifts the stored date, e.g. HasDate -1 with a value of the
            ' 10th stores the 9th.
            If m_iHasDate = 1 OrElse m_iHasDate = 0 Then
                m_Date = value
            Else
                m_Date = value.AddDays(m_iHasDate)
            End If
        End Set
    End Property
    Public Property Look4PrevDt() As Boolean
        Get
            Return m_bLook4PrevDt
        End Get
        Set(ByVal value As Boolean)
            m_bLook4PrevDt = value
        End Set
    End Property
    Public Property HasDate() As Int32
        Get
            Return m_iHasDate
        End Get
        Set(ByVal value As Int32)
            m_iHasDate = value
        End Set
    End Property
    Public ReadOnly Property URLFileName() As String
        Get
            If IsNothing(m_uriSource) = False Then
                ' Takes the last path segment, e.g. "/a/b/file.zip" gives "file.zip"; it stays
                ' empty until PerformDownload creates m_uriSource.
                Return m_uriSource.AbsolutePath.Substring(m_uriSource.AbsolutePath.LastIndexOf("/") + 1)
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public Property UseProxy() As Boolean
        Get
            ' Converts the Int16 flag to a Boolean; the setter writes back exactly 1 or 0.
            Return If(m_iUseProxy = 1, True, False)
        End Get
        Set(ByVal value As Boolean)
            m_iUseProxy = Conv2Int16(IIf(value, 1, 0))
        End Set
    End Property
#End Region

#Region "Events"
    Public Shadows Event EchoStatus(ByVal Key As String, ByVal sMsg As String)
    Public Shadows Event EchoProgress(ByVal Key As String, ByVal value As Int32, ByVal TotBytes As Long, ByVal BytesRecd As Long)
    Public Shadows Event DownloadCancelled(ByVal Key As String, ByVal sFile As String)
    Public Shadows Event DownloadCompleted(ByVal Key As String, ByVal m_sSaveTo As String)
    Public Shadows Event InvalidCredentials(ByVal Key As String)
    Public Shadows Event FileNotFound(ByVal Key As String)
    Public Shadows Event EchoError(ByVal ex As Exception, ByVal Key As String)
#End Region

    ''' <summary>
    ''' Each constructor splits an address of the form "template|n" into the template and an eCase
    ''' value, so "...|2" selects LOWERCASE; any exception is reported through EchoError rather than
    ''' thrown.
    ''' </summary>
    Public Sub New(ByVal sDwnldAddr As String, ByVal sSaveTo As String, ByVal sKey As String)
        Try

            m_sRawURL = sDwnldAddr
            m_sRawSaveTo = sSaveTo

            ' Without a "|" the whole address is kept and m_Case stays None.
            If sDwnldAddr.Contains("|") Then
                m_sRawURL = Split(sDwnldAddr, "|")(0) : m_Case = CType(Split(sDwnldAddr, "|")(1), eCase)
            End If

            m_bDwnldStarted = False
            m_sKey = sKey
            RaiseEvent EchoStatus(m_sKey, "Download initialized")

        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the first constructor, plus proxy settings and a user ID.
    ''' </summary>
    Public Sub New(ByVal sDwnldAddr As String, ByVal sSaveTo As String, ByVal sKey As String,
                   ByVal sProxyIP As String, ByVal iProxyPort As Int32, ByVal sProxyUserName As String,
                   ByVal sProxyPwd As String, ByVal sUserID As String, ByVal iUseProxy As Int16)
        Try

            m_sRawURL = sDwnldAddr
            m_sRawSaveTo = sSaveTo

            If sDwnldAddr.Contains("|") Then
                m_sRawURL = Split(sDwnldAddr, "|")(0) : m_Case = CType(Split(sDwnldAddr, "|")(1), eCase)
            End If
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
    ''' Also stores a user name and password, which the download and probe code shown here does not
    ''' send.
    ''' </summary>
    Public Sub New(ByVal sDwnldAddr As String, ByVal sSaveTo As String, ByVal sKey As String,
                   ByVal sProxyIP As String, ByVal iProxyPort As Int32, ByVal sProxyUserName As String,
                   ByVal sProxyPwd As String, ByVal sUserID As String, ByVal sUserName As String,
                   ByVal sPwd As String, ByVal iUseProxy As Int16)
        Try

            m_sRawURL = sDwnldAddr
            m_sRawSaveTo = sSaveTo

            If sDwnldAddr.Contains("|") Then
                m_sRawURL = Split(sDwnldAddr, "|")(0) : m_Case = CType(Split(sDwnldAddr, "|")(1), eCase)
            End If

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
#Region "Download exchange bhavcopy files"
    Public Sub nsefnosettlementrate()


    End Sub

#End Region
#Region "Downloader stuff"
    ''' <summary>
    ''' Timer callback that reports elapsed time and the bytes received since the previous call.
    ''' </summary>
    Public Sub DownloadProgress(ByVal sender As Object, ByVal e As TimerElapsedEventArgs)
        Try

            Dim elapsedSincestart As TimeSpan = TimeSpan.FromTicks(Now.Ticks - m_StartTime)
            ' Hours come from Math.Floor(TotalHours), so a run of 26 h 5 min 3 s shows as 26:05:03
            ' rather than wrapping at 24.
            Dim elapsedTime As String = "Elapsed Time: " + String.Format("{0:00}:{1:00}:{2:00}", Math.Floor(elapsedSincestart.TotalHours), elapsedSincestart.Minutes, elapsedSincestart.Seconds)
            ' Delta since the last tick, e.g. 250000 bytes before and 400000 now gives 150000,
            ' shown as "150.00 KB/s"; a delta of zero shows ".00".
            Dim speed As Long = m_iCurrBytes - m_iPrevBytes
            Dim currSpeed As String = "Speed: " & (speed / 1000).ToString("#.00") & " KB/s"
            m_iPrevBytes = m_iCurrBytes
            RaiseEvent EchoStatus(m_sKey, elapsedTime + vbCrLf + currSpeed)

        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the counters, then starts the URL probe and the download on separate threads; the
    ''' wait object must exist before either thread starts.
    ''' </summary>
    Public Sub StartDownload()
        Try
            'Lets initialize the downloader
            'Reset the timer and the counters
            m_StartTime = Now.Ticks
            m_iCurrBytes = 0 : m_iPrevBytes = 0
            m_waitObject = New Threading.ManualResetEvent(False)
            Dim thGetURL As New Threading.Thread(AddressOf GetRightURL)
            thGetURL.Start()
            Dim thDownload As New Threading.Thread(AddressOf PerformDownload)
            thDownload.Start()

        Catch ex As Exception
            m_bDwnldStarted = False
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the dated URL and checks it up to five times, stepping back one day after each miss
    ''' when Look4PrevDt is set.
    ''' </summary>
    Private Sub GetRightURL()
        Try
            m_bFileExists = False
            Dim sURL As String = AssignDt(m_sRawURL, m_Date)
            ' Trace with all misses starting at day D: days D to D-4 are checked, and m_Date ends
            ' at D-5, unchecked, with m_bFileExists still False.
            For iter As Int32 = 1 To 5
                RaiseEvent EchoStatus(m_sKey, "Checking if " + sURL + " exists")
                g_AutoDownload.Add("Key:" & m_sKey & ",Checking if " & sURL & " exists")
                m_bFileExists = FileExistsOnServer(sURL)

                ' Stops after the first check when looking back is off, whatever its result.
                If m_bFileExists = True OrElse m_bLook4PrevDt = False Then Exit For
                m_Date = DateAdd(DateInterval.Day, -1, m_Date)
                sURL = AssignDt(m_sRawURL, m_Date)
            Next
            ' PerformDownload builds its Uri from this field.
            m_sURL = sURL 'Init this variable if we restart the download
            RaiseEvent EchoStatus(m_sKey, "Starting download for " + sURL)
            ' Signalled on both the success path and the exception path, so PerformDownload never
            ' waits on a failed probe.
            m_waitObject.Set()
        Catch ex As Exception
            ErrorLog(ex)
            m_waitObject.Set()
        End Try
    End Sub
    ''' <summary>
    ''' Runs on its own thread and returns once the asynchronous download has been started;
    ''' completion arrives through m_WebClient_DownloadFileCompleted.
    ''' </summary>
    Public Sub PerformDownload()
        Try
            m_waitObject.WaitOne()

            If m_bFileExists = True Then
                ' Uses m_Date as GetRightURL left it, so the save path carries the same date as
                ' the file found.
                m_sSaveTo = AssignDt(m_sRawSaveTo, m_Date)
                m_uriSource = New Uri(m_sURL)
                m_WebClient = New Net.WebClient

                With m_WebClient
                    If UseProxy Then
                        ' A proxy is set only when both the address and a non-zero port are given.
                        If Not m_sProxyIP = "" AndAlso Not m_iProxyPort = 0 Then
                            m_WebClient.Proxy = New Net.WebProxy(m_sProxyIP, m_iProxyPort)
                        End If
                        ' Credentials are set only when both the proxy user name and the password
                        ' are non-empty; the logged text shows the password as asterisks.
                        If Not m_sProxyUserName = "" AndAlso Not m_sProxyPwd = "" Then
                            m_WebClient.Proxy.Credentials = New System.Net.NetworkCredential(m_sProxyUserName, m_sProxyPwd)
                        End If
                        g_AutoDownload.Add(String.Format("FileExistsOnServer::WITHPROXY: ProxyDetails IP:{0} Port:{1}, ProxyUserName: {2} PWd{3}:", m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****"))
                    Else
                        g_AutoDownload.Add(String.Format("FileExistsOnServer::NOPROXY: ProxyDetails IP:{0} Port:{1}, ProxyUserName: {2} PWd{3}:", m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****"))
                    End If
                    .Headers.Add(System.Net.HttpRequestHeader.Accept, "*/*")
                    .Headers.Add(System.Net.HttpRequestHeader.UserAgent, "Mozilla/4.0")
                    .Headers.Add(System.Net.HttpRequestHeader.ContentType, "application/*")
                    ' Returns at once; the WithEvents field routes progress and completion to the
                    ' handlers below.
                    .DownloadFileAsync(m_uriSource, m_sSaveTo)
                End With
                m_bDwnldStarted = True : RaiseEvent EchoStatus(m_sKey, "Downloading " + URLFileName)
            Else
                ' Raised when the probe found nothing, including after every look-back day missed.
                RaiseEvent FileNotFound(m_sKey)
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' CancelAsync makes the completion handler run with Cancelled set; before a download starts or
    ''' after it ends the field is Nothing and the error goes to EchoError.
    ''' </summary>
    Public Sub CancelDownload()
        Try
            m_WebClient.CancelAsync()

        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or an empty string when the dialog is cancelled or fails; an empty
    ''' filter becomes "All Files (*.*)|*.*".
    ''' </summary>
    Public Function SelectFileToSaveTo(Optional ByVal sFilter As String = "") As String
        Try
            Dim sflDialog = New SaveFileDialog()

            If sFilter = String.Empty Then sFilter = "All Files (*.*)|*.*"

            sflDialog.Filter = sFilter
            sflDialog.Title = "Specify File Name to Save to .."

            If sflDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Return sflDialog.FileName
            End If
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try

        Return String.Empty
    End Function
#Region "Private Sub routines"
    ''' <summary>
    ''' Replaces the text delimited by << and >> eg. <<yyyyMMdd>> with  today's date or desired date format
    ''' </summary>
    ''' <param name="sText">Text with embedded dates in << >></param>
    Private Function AssignDt(ByVal sText As String, ByVal dt As DateTime) As String
        ' Returns an empty string if any step fails, for example because of an invalid format
        ' inside the markers.
        Try
            ' The capturing group keeps each <<...>> token in the result, e.g. "data_<<MMM>>.zip"
            ' splits into "data_", "<<MMM>>" and ".zip".
            Dim cBreakText As String() = Regex.Split(sText, "(<<.*?>>)")

            For iter As Int32 = 0 To cBreakText.Length - 1
                If cBreakText(iter).StartsWith("<<") = True Then
                    ' The text between the markers becomes the DateTime format, so "<<MMM>>" for a
                    ' March date gives "Mar", and "mar" under LOWERCASE.
                    cBreakText(iter) = dt.ToString(Regex.Replace(cBreakText(iter), "<<|>>", ""))
                    If m_Case = eCase.LOWERCASE Then
                        cBreakText(iter) = cBreakText(iter).ToLower
                    ElseIf m_Case = eCase.UPPERCASE Then
                        cBreakText(iter) = cBreakText(iter).ToUpper
                    End If
                End If
            Next

            ' Joining the pieces keeps the literal text and order of the template unchanged.
            Return String.Join("", cBreakText)
        Catch ex As Exception
            ErrorLog(ex)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Check if specified file exists on server.
    ''' </summary>
    ''' <param name="sURL">string: URL to check if exists on server</param>
    ''' <returns>Boolean: True if exists else false</returns>
    Private Function FileExistsOnServer(ByVal sURL As String) As Boolean
        ' Fetches the URL and judges its first line; any exception falls through and the function
        ' returns the Boolean default, False.
        Using webClient As New Net.WebClient
            With webClient
                .Headers.Add(System.Net.HttpRequestHeader.Accept, "*/*")
                .Headers.Add(System.Net.HttpRequestHeader.UserAgent, "Mozilla/4.0")
                .Headers.Add(System.Net.HttpRequestHeader.ContentType, "application/*")
                If UseProxy Then
                    If Not m_sProxyIP = "" AndAlso Not m_iProxyPort = 0 Then
                        .Proxy = New Net.WebProxy(m_sProxyIP, m_iProxyPort)
                    End If
                    If Not m_sProxyUserName = "" AndAlso Not m_sProxyPwd = "" Then
                        .Proxy.Credentials = New System.Net.NetworkCredential(m_sProxyUserName, m_sProxyPwd)
                    End If
                    g_AutoDownload.Add(String.Format("FileExistsOnServer::WITHPROXY: ProxyDetails IP:{0} Port:{1}, ProxyUserName: {2} PWd{3}:", m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****"))
                Else
                    g_AutoDownload.Add(String.Format("FileExistsOnServer::NOPROXY: ProxyDetails IP:{0} Port:{1}, ProxyUserName: {2} PWd{3}:", m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****"))
                End If
                ' This assignment is process-wide, so every later HTTPS request in the process
                ' uses ValidateRemoteCertificate.
                System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
                Try
                    Using stream As IO.Stream = .OpenRead(sURL)
                        Using sr As New IO.StreamReader(stream)
                            Dim sLineOutput As String = sr.ReadLine()
                            g_AutoDownload.Add("FileExistsOnServer::URL:" & sURL & ",Line output:" & sLineOutput)
                            ' A non-empty first line counts as the file, unless it is "<html>" or
                            ' starts with "<!DOCTYPE", which is taken as a web page in place of
                            ' the file.
                            Return If(sLineOutput.Length > 0 AndAlso Not sLineOutput = "<html>" AndAlso Not sLineOutput.StartsWith("<!DOCTYPE"), True, False)
                        End Using
                    End Using
                Catch ex As Exception
                    ' These two message texts only add a console line; every exception is passed
                    ' to ErrorLog.
                    If ex.Message.ToLowerInvariant.Contains("the remote server returned an error: (404) not found.") OrElse _
                        ex.Message.ToLowerInvariant.Contains("the remote name could not be resolved") Then Console.WriteLine("File does not exist.")
                    ErrorLog(ex)
                End Try
            End With
        End Using
    End Function
    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object,
                ByVal certificate As Security.Cryptography.X509Certificates.X509Certificate,
                ByVal chain As Security.Cryptography.X509Certificates.X509Chain,
                ByVal sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean
        ' Accepts a certificate only when the TLS handshake reported no policy errors.
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None
    End Function

#End Region

#Region "Downloader helpers"
    ''' <summary>
    ''' Maps the outcome to a single event, checking Cancelled before Error so that a cancelled
    ''' download raises DownloadCancelled.
    ''' </summary>
    Private Sub m_WebClient_DownloadFileCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles m_WebClient.DownloadFileCompleted
        Try


            If e.Cancelled Then

                RaiseEvent DownloadCancelled(m_sKey, m_sSaveTo)

            ElseIf Not e.Error Is Nothing Then

                ' The match depends on the English message text; any other failure is raised as
                ' EchoError.
                If e.Error.Message.StartsWith("The remote server returned an error: (404) Not Found.") Then
                    RaiseEvent FileNotFound(m_sKey)
                Else
                    RaiseEvent EchoError(e.Error, m_sKey)
                End If

            Else

                RaiseEvent DownloadCompleted(m_sKey, m_sSaveTo)

            End If
            ' Clearing the client means a later CancelDownload goes to its catch block.
            m_WebClient = Nothing
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the byte count that DownloadProgress uses for its speed figure, and forwards the
    ''' progress details.
    ''' </summary>
    Private Sub m_WebClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles m_WebClient.DownloadProgressChanged
        Try
            m_iCurrBytes = e.BytesReceived
            RaiseEvent EchoProgress(m_sKey, e.ProgressPercentage, e.TotalBytesToReceive, e.BytesReceived)
        Catch ex As Exception
            RaiseEvent EchoError(ex, m_sKey)
        End Try
    End Sub
#End Region
#End Region
#Region "Enums, Structs, Classes"
    ''' <summary>
    ''' The numeric values match the suffix parsed after "|" in the constructors; MIXCASE and None
    ''' leave the date text unchanged.
    ''' </summary>
    Private Enum eCase As Int32
        None = 0
        UPPERCASE = 1
        LOWERCASE = 2
        MIXCASE = 3
    End Enum
#End Region
End Class
