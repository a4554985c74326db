Imports System.ComponentModel
Imports ClassLibrary
Imports System.Net
Imports System.IO
Imports xHawkEyeServer.mdlCommonAutoDnld

''' <summary>
''' Downloads one file from a web or FTP address into _DnLdPath\_FileName. FTP downloads run
''' synchronously inside StartDownload, while web downloads run asynchronously through
''' _WebClient and report back through its events.
''' </summary>
Public Class clsDownload
    Private _WebClient As WebClient
    Private _ftp As FtpWebRequest
    Private _webreq As WebRequest

    ''' <summary>
    ''' The file name takes the date when the instance is created, as AutoProcessyyyyMMdd.log,
    ''' so an instance that lives past midnight keeps writing to the earlier day's file.
    ''' </summary>
    Public g_oLog As New clsWriteLog(Application.StartupPath & "\AutoProcess" & (Format(Now, "yyyyMMdd")) & ".log") 'Create log file for the software

    Private m_iCnt As Integer = 0

    'Provides notification that a file download has completed, either successfully or unsuccessfully.
    Public Event CompleteCallback As DownloadCompleteHandler

    'Provides notification about the progress of a data download operation.
    Public Event ProgressCallback As DownloadProgressChangeHandler

    'Provides notification that a file download has completed, either successfully or unsuccessfully.
    Public Event CompleteCallbackFTP As DownloadCompleteHandlerFTP

    'Provides notification about the progress of a data download operation.
    Public Event ProgressCallbackFTP As DownloadProgressChangeHandlerFTP


    Private _SrNo As Integer
    Private _File_Type As String          'Filetype U=URL, F=FTP
    Private _URL As String
    Private _DnLdPath As String           'Full path of local drive wherein file is to downloaded and saved
    Private _FileName As String
    Private _Key As String

    Private _UserName As String
    Private _Pwd As String
    Private _Path_Type As String          'Path Type H=Http, U=UNC
    Private _ProxyIP As String
    Private _ProxyPort As Integer
    Private _ProxyUserName As String
    Private _ProxyPwd As String
    Private _Proxy As WebProxy             'Provides the web proxy

    'Returns File type, Url or FTP
    Public ReadOnly Property File_Type() As String
        Get
            Return _File_Type
        End Get
    End Property

    Public Property URL() As String
        Get
            Return _URL
        End Get
        Set(ByVal value As String)
            _URL = value
        End Set
    End Property

    Public ReadOnly Property DnLdPath() As String
        Get
            Return _DnLdPath
        End Get
    End Property

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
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

    Public Sub New(ByVal iSrno As Integer, ByVal sFile_Type As String, ByVal sUrl As String, _
                   ByVal bExtract As Boolean, ByVal iSysOrUser As Byte, ByVal sDnLdPath As String, _
                   ByVal sFileName As String, ByVal sUserName As String, ByVal sPwd As String, _
                   ByVal sPath_Type As String, ByVal oInternetSetting As mdlCommonAutoDnld.stInternetSettings)

        'Log the call
        g_oLog.Add("->" & Format(Now, "hh:mm:ss fff") & "->clsDownload->New ->" & _Key & "->" & iSrno)
        _WebClient = New WebClient

        _SrNo = iSrno
        _File_Type = sFile_Type
        _URL = sUrl
        _DnLdPath = sDnLdPath
        _FileName = sFileName
        _UserName = sUserName
        _Pwd = sPwd
        _Path_Type = sPath_Type
        _ProxyIP = oInternetSetting.ProxyIP
        _ProxyPort = oInternetSetting.ProxyPort
        _ProxyUserName = oInternetSetting.ProxyUserName
        _ProxyPwd = oInternetSetting.ProxyPwd

        If _ProxyIP <> "" Then
            _Proxy = New WebProxy(_ProxyIP, _ProxyPort)
            If _ProxyUserName <> "" Then
                'If proxy needs authentication?
                _Proxy.Credentials = New NetworkCredential(_ProxyUserName, _ProxyPwd)
            End If
            'Set proxy of the WebClient
            _WebClient.Proxy = _Proxy
        End If

        ' FTP instances return before the handlers are attached, so they never raise
        ' CompleteCallback or ProgressCallback. They report only through CompleteCallbackFTP
        ' and ProgressCallbackFTP from StartDownload.
        If _Path_Type = "FTP" Then
            Exit Sub

        End If

        'Adds an event handler for the DownloadFileCompleted event.
        AddHandler _WebClient.DownloadFileCompleted, AddressOf DownloadCompleteHandler


        'Adds an event handler for the DownloadProgressChanged event.
        AddHandler _WebClient.DownloadProgressChanged, AddressOf DownloadProgressChangedHandler


        'Adds an event handler for the DownloadDataCompleted event.
        AddHandler _WebClient.DownloadDataCompleted, AddressOf DownloadDataCompleteHandler

    End Sub

    ''' <summary>
    ''' All fields keep their defaults here, and _WebClient stays Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    'Check if the Dnld path is created. If no then create it
    Private Sub chkNCreateDir(ByVal sPath As String)
        Try
            If Directory.Exists(sPath) = False Then
                Directory.CreateDirectory(sPath)
            End If
        Catch ex As Exception
            ErrorLog(ex)

        End Try

    End Sub

    'Check address whether valid or not
    Public Function CheckAddress() As Boolean
        Try
            g_oLog.Add("->" & Format(Now, "hh:mm:ss fff") & "->clsDownload->CheckAddress ->" & _Key & "->" & _SrNo)
            Return CheckAddress(_URL, _Proxy)
        Catch ex As Exception
            Return False
        End Try
    End Function

    'check address whether valid or not
    Private Function CheckAddress(ByVal URL As String, ByVal oProxy As WebProxy) As Boolean
        Try
            g_oLog.Add("->" & Format(Now, "hh:mm:ss fff") & "->clsDownload->CheckAddress ->" & _Key & "->" & _SrNo)
            ' An FTP address counts as valid only if SIZE reports more than 0 bytes, so an
            ' empty file is treated as invalid.
            If _Path_Type = "FTP" Then
                Dim sUrl As String
                Dim oUrl As Uri
                sUrl = Trim(_URL)

                ' New Uri throws on a malformed address, and the Catch below turns that into
                ' False.
                oUrl = New Uri(Uri.EscapeUriString(_URL))

                Uri.TryCreate(_URL, UriKind.Absolute, oUrl)

                _ftp = WebRequest.Create(oUrl)
                _ftp.Credentials = New NetworkCredential(_UserName, _Pwd)
                ' With KeepAlive off, the control connection closes after each request, so
                ' every request logs in again.
                _ftp.KeepAlive = False
                _ftp.UseBinary = True
                _ftp.UsePassive = True

                Dim iFileSize As Long = 0
                _ftp.Method = "SIZE"
                Dim oSize As System.Net.FtpWebResponse = _ftp.GetResponse()
                Try
                    iFileSize = oSize.ContentLength
                Finally
                    If Not oSize Is Nothing Then
                        oSize.Dispose()
                    End If
                End Try
                Return iFileSize > 0

            Else

                Dim webReq As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(URL), System.Net.HttpWebRequest)
                If IsNothing(oProxy) = False Then
                    webReq.Proxy = oProxy
                End If
                With webReq
                    .Accept = "*/*"
                    .UserAgent = "Mozilla/4.0"
                End With

                Dim dFileLength As Long
                ' GetResponse throws a WebException for error status codes. A response without
                ' Content-Length gives -1 here, which also returns False.
                Dim myFile As WebResponse = webReq.GetResponse()
                dFileLength = myFile.ContentLength
                myFile.Close()

                Return dFileLength > 0

            End If

        Catch ex As Exception
            ErrorLog(ex)
            Return False
        End Try
    End Function


    'Start downloading the file
    Public Function StartDownload() As Boolean

        Try
            g_oLog.Add("->" & Format(Now, "hh:mm:ss fff") & "->clsDownload->StartDownload ->" & _Key & "->" & _SrNo & "->URL:" & _URL)
            If _Path_Type = "FTP" Then
                'FTP File
                Dim sUrl As String
                Dim oUrl As Uri
                sUrl = Trim(_URL)

                oUrl = New Uri(Uri.EscapeUriString(_URL))

                Uri.TryCreate(_URL, UriKind.Absolute, oUrl)

                _ftp = WebRequest.Create(oUrl)
                _ftp.Credentials = New NetworkCredential(_UserName, _Pwd)

                _ftp.KeepAlive = False
                _ftp.UseBinary = True
                _ftp.UsePassive = True

                Dim iFileSize As Long = 0
                _ftp.Method = "SIZE"
                Dim oSize As System.Net.FtpWebResponse = _ftp.GetResponse()
                Try
                    iFileSize = oSize.ContentLength
                Finally
                    If Not oSize Is Nothing Then
                        oSize.Dispose()
                    End If
                End Try

                RaiseEvent ProgressCallbackFTP(Nothing, iFileSize, 0, _Key, eProcessStatus.DownloadStarted.ToString, "")


                ' A new request is needed because an FtpWebRequest can be sent only once, and
                ' the SIZE request above has already been sent.
                _ftp = WebRequest.Create(sUrl)
                _ftp.Credentials = New NetworkCredential(_UserName, _Pwd)
                _ftp.KeepAlive = False
                _ftp.UseBinary = True
                _ftp.Method = WebRequestMethods.Ftp.DownloadFile


                Dim bts() As Byte
                Using oDntResp As FtpWebResponse = CType(_ftp.GetResponse, FtpWebResponse)
                    Using oStrm As System.IO.Stream = oDntResp.GetResponseStream
                        'Create folder if not exists
                        chkNCreateDir(_DnLdPath)

                        'Create a new file
                        Using oStrmW As FileStream = New IO.FileStream(_DnLdPath & "\" & _FileName, IO.FileMode.Create)

                            ReDim bts(-1)
                            ' New Byte(1047) gives 1048 elements, so each read returns at most
                            ' 1048 bytes.
                            Dim iBuff() As Byte = New Byte(1047) {}
                            Dim iLen As Integer = 0
                            Dim iDwnlded As Long = 0

                            Do
                                iLen = oStrm.Read(iBuff, 0, iBuff.Length)
                                iDwnlded += iLen
                                ' m_iCnt is shared with the web progress handler and is never
                                ' reset. Progress goes out on every tenth read, which is at
                                ' most every 10480 bytes. The first report of a download can
                                ' arrive sooner if earlier downloads left the count part way
                                ' through a ten.
                                m_iCnt = m_iCnt + 1
                                If (m_iCnt Mod 10) = 0 Then
                                    RaiseEvent ProgressCallbackFTP(Nothing, iFileSize, iDwnlded, _Key, eProcessStatus.DownloadStarted.ToString, "")
                                End If
                                ' When Read returns 0 at the end of the stream, this writes
                                ' nothing before the loop exits.
                                oStrmW.Write(iBuff, 0, iLen)
                                If iLen = 0 Then
                                    Exit Do
                                End If
                            Loop

                            oStrm.Close()
                            oStrmW.Flush()
                            oStrmW.Close()
                        End Using

                        oStrm.Close()
                    End Using
                    oDntResp.Close()
                End Using

                ' Success passes the total size with 0 downloaded. Failures below pass -1 for
                ' both.
                RaiseEvent CompleteCallbackFTP(Nothing, iFileSize, 0, _Key, eProcessStatus.DownloadDone.ToString, "")
                Return True

            End If

            ' This proxy replaces the one set in the constructor. The credentials are set
            ' after the assignment and still apply, because the WebClient holds this same
            ' object.
            If _ProxyIP <> "" Then
                Dim oProxy As WebProxy
                oProxy = New WebProxy(_ProxyIP, _ProxyPort)
                'Set proxy of the WebClient
                _WebClient.Proxy = oProxy
                If _ProxyUserName <> "" Then
                    'If proxy needs authentication?
                    oProxy.Credentials = New NetworkCredential(_ProxyUserName, _ProxyPwd)
                End If

            End If

            'Set the request headers of the WebClient
            With _WebClient
                .Headers.Add(HttpRequestHeader.Accept, "*/*")
                .Headers.Add(HttpRequestHeader.UserAgent, "Mozilla/4.0")
            End With

            ' This returns as soon as the download starts, so True means started, not
            ' finished. The result arrives through DownloadCompleteHandler. As in the FTP
            ' branch, the target folder is created here if it does not exist.
            chkNCreateDir(_DnLdPath)
            _WebClient.DownloadFileAsync(New Uri(URL), _DnLdPath & "\" & _FileName)
            Return True
        Catch wex As WebException
            ErrorLog(wex)
            ' Web errors are reported through CompleteCallbackFTP with -1, -1 whatever the
            ' path type.
            RaiseEvent CompleteCallbackFTP(Nothing, -1, -1, _Key, eProcessStatus.DownloadDone.ToString, "")
        Catch ex As Exception
            If _Path_Type = "FTP" Then
                RaiseEvent CompleteCallbackFTP(Nothing, -1, -1, _Key, eProcessStatus.DownloadDone.ToString, "")
            Else
                ' This is the WebClient message for a call made while an earlier asynchronous
                ' operation on the same instance is still running. It is matched
                ' case-insensitively anywhere in the exception text.
                Dim sError As String = "WebClient does not support concurrent I/O operations."
                If ex.ToString.ToUpper.IndexOf(sError.ToUpper) <> -1 Then
                    ' The event args carry the error and are marked as cancelled.
                    Dim oError As New System.ComponentModel.AsyncCompletedEventArgs(New Exception(sError), True, Nothing)
                    RaiseEvent CompleteCallback(Nothing, oError, _Key, sError, "")
                Else
                    RaiseEvent CompleteCallbackFTP(Nothing, -1, -1, _Key, eProcessStatus.DownloadDone.ToString, "")
                End If
            End If
            ErrorLog(ex)
        End Try
        ' This is reached only after one of the Catch blocks above has run.
        Return False
    End Function

    Private Sub CreateNewAddress(ByRef FileName As String, ByRef URL As String)
        Try

        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub

    'Cancel the Download event
    Public Sub Cancel()
        Try
            ' Only the WebClient transfer is cancelled. An FTP download in StartDownload runs
            ' synchronously and is not stopped by this.
            _WebClient.CancelAsync()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    'Passes the completion of a file download on to the caller
    Public Sub DownloadCompleteHandler(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Try
            g_oLog.Add("->" & Format(Now, "hh:mm:ss fff") & "->clsDownload->DownloadCompleteHandler ->" & _Key & "->" & _SrNo)
            RaiseEvent CompleteCallback(sender, e, _Key, eProcessStatus.DownloadDone.ToString, "")
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub DownloadProgressChangedHandler(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Try
            g_oLog.Add("->" & Format(Now, "hh:mm:ss fff") & "->clsDownload->DownloadProgressChangedHandler ->" & _Key & "->" & _SrNo)

            m_iCnt = m_iCnt + 1
            ' Only every tenth progress event is passed on, using the same counter as the FTP
            ' loop.
            If (m_iCnt Mod 10) = 0 Then
                RaiseEvent ProgressCallback(sender, e, _Key, eProcessStatus.DownloadStarted.ToString, "")
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Public Sub DownloadDataCompleteHandler(ByVal sender As Object, ByVal e As DownloadDataCompletedEventArgs)
        Try
            g_oLog.Add("->" & Format(Now, "hh:mm:ss fff") & "->clsDownload->DownloadDataCompleteHandler ->" & _Key & "->" & _SrNo)
            RaiseEvent CompleteCallback(sender, e, _Key, eProcessStatus.DownloadDone.ToString, "")
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


End Class
