' Holds the settings for one file to be fetched and starts its download, choosing the transport
' from the URL: HTTPS addresses containing a tilde go to clsWinScp, other HTTP(S) addresses go to
' a WebClient, and FTP addresses go to clsFTPDownload. Each transport's events are caught by
' private handlers here and raised again as this class's own events. Most of them are tagged with
' _Key, so a listener serving many instances can tell which file they belong to. WebClient results
' come through CompleteCallback and ProgressCallback, and the other two transports report through
' the FTP-suffixed events. The full constructor must run before a download, because it creates the
' WebClient and wires its handlers.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms
Imports ClassLibrary

''' <summary>
''' Most settings are reachable both as public fields and through properties over the same fields,
''' so a change made either way is seen by the other.
''' </summary>
Public Class clsAutoUpdate

    ''' <summary>
    ''' One WebClient per instance, reused by every HTTP download of that instance. A second
    ''' DownloadFileAsync while one is still running makes WebClient throw, which the download
    ''' methods catch and log.
    ''' </summary>
    Private _WebClient As WebClient
    Public _FileNo As Integer
    ''' <summary>
    ''' The URI built by the last HTTP branch of StartDownload. A malformed URL throws there, before
    ''' any header or proxy is touched.
    ''' </summary>
    Dim m_uriSource As Uri
    Public _File_Type As String
    Private _DownloadURL As String
    Public _Name_Frmt As String
    Public _Extn As String
    Public _Extn_After_Extractn As String
   
    Public _Extract As Boolean
    Public _Perform_Actn As Boolean
    Public _Actn_Performed_On As String 'B-> Before Extractn &  A -> After Extractn
    Public _Level As Byte
    Public _Sequence As Byte
    Public _TableName As String
    Public _IgnoreFirstLine As Byte
    Public _SysOrUser As SysOrUser
    ''' <summary>
    ''' Included in almost every event this class raises, and set only through the Key property.
    ''' </summary>
    Dim _Key As String
    Public _FileStatus As FileStatus
    Public _FileName As String
    Public _Description As String
    Public _File2Upload As String
    Public _Extensions As String

    Public Event CompleteCallback As DownloadCompleteHandler
    Public Event ProgressCallback As DownloadProgressChangeHandler
    Public Event CompleteCallbackFTP As DownloadCompleteFTPHandler
    Public Event ProgressCallbackFTP As DownloadProgressChangeFTPHandler
    Public Event FileNotFoundFTP As FileNotFoundFTPHandler
    Public Event EchoStatusFTP As EchoStatusHandler
    ''' <summary>
    ''' Copies every argument into its field and then attaches the WebClient handlers. If any step
    ''' throws, the error is logged and the object is left partly set up, possibly without those
    ''' handlers.
    ''' </summary>
    Public Sub New(ByVal iFileno As Integer, ByVal sFile_Type As String, ByVal sUrl As String, ByVal sName_Frmt As String, _
                   ByVal sExtn As String, ByVal sExtn_After_Extractn As String, ByVal bExtract As Boolean, _
                   ByVal bPerform_Actn As Boolean, ByVal sAct_Per_On As String, _
                   ByVal iLevel As Byte, ByVal iSeq As Byte, ByVal iSysOrUser As Byte, ByVal iDwncomp As Byte, _
                   ByVal sTableName As String, ByVal iIgnoreFirstLine As Byte, ByVal sFile2Upload As String, ByVal sExtensions As String, _
                   ByVal sFileName As String, ByVal sDescription As String, ByVal key As String, _
                   ByVal ProxyIP As String, ByVal ProxyPort As Integer, ByVal ProxyUserName As String, ByVal ProxyPwd As String)
        Try
            _WebClient = New WebClient
            _FileNo = iFileno
            _File_Type = sFile_Type
            _DownloadURL = sUrl
            _Name_Frmt = sName_Frmt
            _Extn = sExtn
            _Extn_After_Extractn = sExtn_After_Extractn
            _Extract = bExtract
            _Perform_Actn = bPerform_Actn
            _Actn_Performed_On = sAct_Per_On
            _Level = iLevel
            ' The Byte arguments are converted implicitly to the SysOrUser and FileStatus enums.
            ' StartDownloadold later compares _FileStatus against FileStatus.NotAvailable.
            _SysOrUser = iSysOrUser
            _Sequence = iSeq
            _TableName = sTableName
            _IgnoreFirstLine = iIgnoreFirstLine
            _FileStatus = iDwncomp
            Me.File2Upload = sFile2Upload
            _Extensions = sExtensions
            _FileName = sFileName
            _Description = sDescription

            _ProxyIP = ProxyIP
            _ProxyPort = ProxyPort
            _ProxyUserName = ProxyUserName
            _ProxyPwd = ProxyPwd

            ' Without these two lines, WebClient completion and progress would never reach
            ' CompleteCallback or ProgressCallback.
            AddHandler _WebClient.DownloadFileCompleted, AddressOf DownloadCompleteHandler
            AddHandler _WebClient.DownloadProgressChanged, AddressOf DownloadProgressChangedHandler
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Public Property FileType() As String
        Get
            Return _File_Type
        End Get
        Set(ByVal value As String)
            _File_Type = value
        End Set
    End Property

    Public Property IgnoreLine() As Byte
        Get
            Return _IgnoreFirstLine
        End Get
        Set(ByVal value As Byte)
            _IgnoreFirstLine = value
        End Set
    End Property

    Public Property NameWithFormat() As String
        Get
            Return _Name_Frmt
        End Get
        Set(ByVal value As String)
            _Name_Frmt = value
        End Set
    End Property

    Public Property Extn() As String
        Get
            Return _Extn
        End Get
        Set(ByVal value As String)
            _Extn = value
        End Set
    End Property

    Public Property Extn_After_Extractn() As String
        Get
            Return _Extn_After_Extractn
        End Get
        Set(ByVal value As String)
            _Extn_After_Extractn = value
        End Set
    End Property

    
    Public Property Actn_Performed_On() As String
        Get
            Return _Actn_Performed_On
        End Get
        Set(ByVal value As String)
            _Actn_Performed_On = value
        End Set
    End Property


    Public Property File2Upload() As String
        Get
            Return _File2Upload
        End Get
        Set(ByVal value As String)
            _File2Upload = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored name format as it is, without applying the current date to it the way
    ''' GetFileName does.
    ''' </summary>
    Public Function Get2daysFileName() As String
        Try
            Return _Name_Frmt
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try
    End Function

    Public Function Get2daysFile2Upload() As String
        Try
            Return File2Upload
        Catch ex As Exception
            ErrorLog(ex)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Builds a name by formatting the current time with each format string in turn and joining the
    ''' pieces. For example, formats {"dd","MM"} give "0503" when the day is 5 and the month is 3.
    ''' Now is read anew for each piece, and an empty array gives an empty string.
    ''' </summary>
    Private Function GetFileName(ByVal sFileNFrmt As String()) As String
        Dim sFileName As String = String.Empty
        Try
            For i As Integer = 0 To sFileNFrmt.Length - 1
                sFileName = sFileName + Now.ToString(sFileNFrmt(i))
            Next
        Catch ex As Exception
            ' A Nothing array or a bad format string ends up here, and whatever was built so far
            ' is returned.
            ErrorLog(ex)
        End Try
        Return sFileName
    End Function

    Public Property DownloadURL() As String
        Get
            Return _DownloadURL
        End Get
        Set(ByVal value As String)
            _DownloadURL = value
        End Set
    End Property

    Public Property GetTableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return _Key
        End Get
        Set(ByVal value As String)
            _Key = value
        End Set
    End Property
    Public Property Extensions() As String
        Get
            Return _Extensions
        End Get
        Set(ByVal value As String)
            _Extensions = value
        End Set
    End Property
    Public Property GetDescription() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    Public Property GetFilename1() As String
        Get
            Return Me._FileName
        End Get
        Set(ByVal value As String)
            Me._FileName = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves _WebClient as Nothing with no handlers attached. The HTTP branch of a download and
    ''' Cancel therefore throw, and the error is caught.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <remarks>Date:10-12-2012</remarks>
    Public Function StartDownloadold(ByVal sDwnLoadPath As String, ByVal sUsrName As String, ByVal sPwd As String) As Boolean
        Try

            ' Same routing as StartDownload, but the HTTP branch uses the system proxy and only
            ' downloads when the file status is NotAvailable.
            If Me.DownloadURL.ToUpper().StartsWith("HTTPS") And Me.DownloadURL.IndexOf("~") > 0 Then
                Dim objDwnld As clsWinScp
                If gblVar.ProxyIP = String.Empty Then
                    objDwnld = New clsWinScp(Me.DownloadURL, sDwnLoadPath, 1, sUsrName, sPwd)
                Else
                    objDwnld = New clsWinScp(Me.DownloadURL, sDwnLoadPath, 1, gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd, "", sUsrName, sPwd)
                End If
                objDwnld.Look4PrevDt = False
                objDwnld.HasDate = 0
                objDwnld.Date = Now
                AddHandler objDwnld.EchoStatus, AddressOf objDwnld_EchoStatus
                AddHandler objDwnld.EchoProgress, AddressOf objDwnld_EchoProgress
                AddHandler objDwnld.DownloadCancelled, AddressOf objDwnld_DownloadCancelled
                AddHandler objDwnld.DownloadCompleted, AddressOf objDwnld_DownloadCompleted
                AddHandler objDwnld.FileNotFound, AddressOf objDwnld_FileNotFound
                AddHandler objDwnld.EchoError, AddressOf objDwnld_EchoError
                objDwnld.StartDownload()
            ElseIf Me.DownloadURL.ToUpper().StartsWith("HTTP") Then
                ' The system proxy is applied only when it carries credentials; otherwise the
                ' WebClient keeps its current proxy.
                Dim proxy As IWebProxy = WebRequest.GetSystemWebProxy()
                With _WebClient
                    If Not IsNothing(proxy.Credentials) Then
                        .Proxy = proxy
                    End If
                End With
                ' For any other status nothing is downloaded and the function ends with its
                ' default False.
                If _FileStatus = FileStatus.NotAvailable Then
                    With _WebClient
                        .Headers.Add(Net.HttpRequestHeader.Accept, "zip/*")
                        .Headers.Add(Net.HttpRequestHeader.Accept, "*/*")
                        .Headers.Add(Net.HttpRequestHeader.ContentType, "application/zip")
                        .Headers.Add(Net.HttpRequestHeader.UserAgent, "Mozilla/4.0")
                    End With
                    ' Sets a process-wide callback, so every later HTTPS connection in the program
                    ' uses it. It accepts a certificate only when no SSL policy error was found.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateRemoteCertificate)
                    MaintainLog("Downloading File:" & Me.DownloadURL)
                    _WebClient.DownloadFileAsync(New Uri(DownloadURL), sDwnLoadPath)
                    Return True
                End If
            ElseIf DownloadURL.ToUpper().StartsWith("FTP") Then
                Dim objDwnld As clsFTPDownload
                objDwnld = New clsFTPDownload(DownloadURL, sDwnLoadPath, sUsrName, sPwd, 1, gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd, "")
                objDwnld.Date = Date.Now
                objDwnld.Look4PrevDt = False
                AddHandler objDwnld.EchoStatus, AddressOf objDwnld_EchoStatus
                AddHandler objDwnld.EchoProgress, AddressOf objDwnld_EchoProgress
                AddHandler objDwnld.DownloadCancelled, AddressOf objDwnld_DownloadCancelled
                AddHandler objDwnld.DownloadCompleted, AddressOf objDwnld_DownloadCompleted
                AddHandler objDwnld.FileNotFound, AddressOf objDwnld_FileNotFound
                AddHandler objDwnld.EchoError, AddressOf objDwnld_EchoError
                objDwnld.StartDownload()
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Filled by the full constructor, although both download methods read proxy settings from
    ''' gblVar instead.
    ''' </summary>
    Private _ProxyIP As String
    Private _ProxyPort As Integer
    Private _ProxyUserName As String
    Private _ProxyPwd As String
    Private _Proxy As WebProxy
    ''' <summary>
    ''' True means only that an HTTP download was queued. The WinSCP and FTP branches, an
    ''' unrecognised scheme and any caught exception all end with the default False, and the outcome
    ''' of those transfers arrives later through events.
    ''' </summary>
    Public Function StartDownload(ByVal sDwnLoadPath As String, ByVal sUsrName As String, ByVal sPwd As String) As Boolean
        Try


            If Me.DownloadURL.ToUpper().StartsWith("HTTPS") And Me.DownloadURL.IndexOf("~") > 0 Then
                Dim objDwnld As clsWinScp
                ' With no global proxy IP the shorter constructor is used; otherwise the proxy
                ' settings and an empty string are passed along with the login.
                If gblVar.ProxyIP = String.Empty Then
                    objDwnld = New clsWinScp(Me.DownloadURL, sDwnLoadPath, 1, sUsrName, sPwd)
                Else
                    objDwnld = New clsWinScp(Me.DownloadURL, sDwnLoadPath, 1, gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd, "", sUsrName, sPwd)
                End If
                objDwnld.Look4PrevDt = False
                objDwnld.HasDate = 0
                objDwnld.Date = Now
                ' These six handlers wrap this downloader's events so they can be raised again as
                ' this class's FTP events.
                AddHandler objDwnld.EchoStatus, AddressOf objDwnld_EchoStatus
                AddHandler objDwnld.EchoProgress, AddressOf objDwnld_EchoProgress
                AddHandler objDwnld.DownloadCancelled, AddressOf objDwnld_DownloadCancelled
                AddHandler objDwnld.DownloadCompleted, AddressOf objDwnld_DownloadCompleted
                AddHandler objDwnld.FileNotFound, AddressOf objDwnld_FileNotFound
                AddHandler objDwnld.EchoError, AddressOf objDwnld_EchoError
                objDwnld.StartDownload()
            ElseIf Me.DownloadURL.ToUpper().StartsWith("HTTP") Then
                m_uriSource = New Uri(DownloadURL)
                With _WebClient
                    ' A proxy is set only when both an IP and a non-zero port are configured, and
                    ' credentials only when both a name and a password are present.
                    If gblVar.ProxyIP <> "" AndAlso gblVar.ProxyPort <> 0 Then
                        .Proxy = New System.Net.WebProxy(gblVar.ProxyIP, gblVar.ProxyPort)
                    End If
                    If gblVar.ProxyUserName <> "" AndAlso gblVar.ProxyPwd <> "" Then
                        .Proxy.Credentials = New System.Net.NetworkCredential(gblVar.ProxyUserName, gblVar.ProxyPwd)
                    End If
                    ' The password is written as asterisks, so the log never holds the real value.
                    MaintainLog(String.Format("FileExistsOnServer::WITHPROXY: ProxyDetails IP:{0} Port:{1}, ProxyUserName: {2} PWd{3}:", gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, "****"))

                    .Headers.Add(Net.HttpRequestHeader.Accept, "*/*")
                    .Headers.Add(Net.HttpRequestHeader.UserAgent, "Mozilla/4.0")
                    .Headers.Add(Net.HttpRequestHeader.ContentType, "application/*")

                    ' Returns at once. Progress and the final result come back through
                    ' DownloadProgressChangedHandler and DownloadCompleteHandler on the
                    ' WebClient's event thread.
                    .DownloadFileAsync(m_uriSource, sDwnLoadPath)
                End With
                Return True
            ElseIf DownloadURL.ToUpper().StartsWith("FTP") Then
                Dim objDwnld As clsFTPDownload
                ' FTP always receives the global proxy arguments, even when they are empty, plus
                ' the user's login.
                objDwnld = New clsFTPDownload(DownloadURL, sDwnLoadPath, sUsrName, sPwd, 1, gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd, "")
                objDwnld.Date = Date.Now
                objDwnld.Look4PrevDt = False
                AddHandler objDwnld.EchoStatus, AddressOf objDwnld_EchoStatus
                AddHandler objDwnld.EchoProgress, AddressOf objDwnld_EchoProgress
                AddHandler objDwnld.DownloadCancelled, AddressOf objDwnld_DownloadCancelled
                AddHandler objDwnld.DownloadCompleted, AddressOf objDwnld_DownloadCompleted
                AddHandler objDwnld.FileNotFound, AddressOf objDwnld_FileNotFound
                AddHandler objDwnld.EchoError, AddressOf objDwnld_EchoError
                objDwnld.StartDownload()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the SSL policy check reported no errors.
    ''' </summary>
    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Adds _Key to the WebClient's completion. An exception thrown by a subscriber is shown in a
    ''' message box rather than written to the error log.
    ''' </summary>
    Public Sub DownloadCompleteHandler(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Try
            RaiseEvent CompleteCallback(sender, e, _Key)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards each WebClient progress report together with _Key to ProgressCallback subscribers.
    ''' </summary>
    Public Sub DownloadProgressChangedHandler(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Try
            RaiseEvent ProgressCallback(sender, e, _Key)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stops only the WebClient transfer. The WebClient then raises its completion with Cancelled
    ''' set, which still reaches CompleteCallback.
    ''' </summary>
    Public Sub Cancel()
        Try
            _WebClient.CancelAsync()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub UpdateFileStatus(ByVal iFileStatus As FileStatus)
    End Sub

    Public Sub UpdateUploadStatus(ByVal sUploadStatus As String)
    End Sub

    Public Sub UpdateUploadStatus1(ByVal sUploadStatus As String, ByVal iFileNo As Integer)
    End Sub

    ''' <summary>
    ''' Unlike the other FTP handlers, this one forwards the downloader's own Key rather than _Key.
    ''' </summary>
    Private Sub objDwnld_EchoProgress(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
        Try
            RaiseEvent ProgressCallbackFTP(Key, value, TotBytes, BytesRecd)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub objDwnld_DownloadCancelled(ByVal Key As String, ByVal sFile As String)
        Try

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub objDwnld_DownloadCompleted(ByVal Key As String, ByVal sFile As String)
        Try
            ' Replaces the downloader's Key with this instance's _Key, so listeners identify the
            ' file by the key set on this object.
            RaiseEvent CompleteCallbackFTP(_Key, sFile)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub objDwnld_FileNotFound(ByVal Key As String)
        Try
            ' Passes an empty string as the second argument, since the downloader supplies nothing
            ' but its Key.
            RaiseEvent FileNotFoundFTP(_Key, "")
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub objDwnld_EchoStatus(ByVal Key As String, ByVal sMsg As String)
        Try
            ' Status text from either clsWinScp or clsFTPDownload leaves through this single
            ' event.
            RaiseEvent EchoStatusFTP(_Key, sMsg)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the exception message is passed on, through the same status event as ordinary messages,
    ''' and the downloader's Key is dropped.
    ''' </summary>
    Private Sub objDwnld_EchoError(ByVal ex1 As Exception, ByVal Key As String)
        Try
            RaiseEvent EchoStatusFTP(_Key, ex1.Message)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


End Class
