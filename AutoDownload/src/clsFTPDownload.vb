Imports System
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Microsoft.VisualBasic
Imports System.Net.ServicePointManager

Imports ClassLibrary

''' <summary>
''' One instance handles one download: it fills in the date and user ID in the URL and save path,
''' probes the file size, optionally steps back to earlier dates, and reports the outcome through
''' events tagged with m_sKey.
''' </summary>
Public Class clsFTPDownload

#Region " Private variables "

  Private m_sRawURL As String
  Private m_sRawSaveTo As String
  Private m_FTPClient As FtpWebRequest
  Private m_state As FtpState

  Private m_sProxyIP As String = String.Empty
  Private m_iProxyPort As Integer = 0
  Private m_sProxyUserName As String = String.Empty
  Private m_sProxyPwd As String = String.Empty

  Private m_sFileName As String = String.Empty
  Private m_iUseProxy As Int16 = 0

  Private m_bDwnldStarted As Boolean

  Private m_uriSource As Uri
  Private m_sSaveTo As String = String.Empty

  Private m_sUserName As String = String.Empty
  Private m_sPwd As String = String.Empty

  Private m_sKey As String = String.Empty
  Private m_sUSERID As String = String.Empty
  Private m_iTotalBytes As Long
  Private m_iRecdBytes As Long
  Private m_iFileTimeStamp As Long


  Private m_iHasDate As Integer = 0
  Private m_Date As Date
  Private m_bLook4PrevDt As Boolean
  Private m_bLook4TimeStamp As Boolean
  Private m_bFileExists As Boolean

  Private m_waitObject As ManualResetEvent

#End Region

#Region " Public Properties "

  Public ReadOnly Property DownloadStarted() As Boolean
    Get
      Return m_bDwnldStarted
    End Get
  End Property

  Public Property [Date]() As Date
    Get
      Return m_Date
    End Get
    Set(ByVal value As Date)
      ' HasDate must be set before Date, because the offset is applied only when Date is assigned.
      ' HasDate 0 or 1 keeps the value as given; any other value shifts it by that many days, so
      ' HasDate = -2 turns the 10th into the 8th.
      If m_iHasDate = 0 OrElse m_iHasDate = 1 Then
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

  Public Property HasDate() As Integer
    Get
      Return m_iHasDate
    End Get
    Set(ByVal value As Integer)
      m_iHasDate = value
    End Set
  End Property

  Public Property Look4TimeStamp() As Boolean
    Get
      Return m_bLook4TimeStamp
    End Get
    Set(ByVal value As Boolean)
      m_bLook4TimeStamp = value
    End Set
  End Property

  Public ReadOnly Property URLFileName() As String
    Get
      If Not m_uriSource Is Nothing Then
        ' The text after the last '/' of the source path, or empty before a URL has been resolved.
        Return m_uriSource.AbsolutePath.Substring(m_uriSource.AbsolutePath.LastIndexOf("/") + 1)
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
      ' Stored as 1 or 0. The constructor takes the raw Int16, and any value other than 1 reads as
      ' no proxy.
      m_iUseProxy = Conv2Int16(IIf(value, 1, 0))
    End Set
  End Property

  ' Delegates & Events 
#End Region 

#Region " Events & Delegates "

#Region " Public Delegates "
  Public Delegate Sub EchoStatusEventHandler(ByVal Key As String, ByVal sMsg As String)
  Public Delegate Sub EchoProgressEventHandler(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
  Public Delegate Sub DownloadCancelledEventHandler(ByVal Key As String, ByVal sFile As String)
  Public Delegate Sub DownloadCompletedEventHandler(ByVal Key As String, ByVal m_sSaveTo As String)
  Public Delegate Sub EchoErrorEventHandler(ByVal ex As Exception, ByVal Key As String)
  Public Delegate Sub InvalidCredentialsEventHandler(ByVal Key As String)
  Public Delegate Sub FileNotFoundEventHandler(ByVal Key As String)

  Public Event EchoStatus As EchoStatusEventHandler
  Public Event EchoProgress As EchoProgressEventHandler
  Public Event DownloadCancelled As DownloadCancelledEventHandler
  Public Event DownloadCompleted As DownloadCompletedEventHandler
  Public Event InvalidCredentials As InvalidCredentialsEventHandler
  Public Event FileNotFound As FileNotFoundEventHandler
  Public Event EchoError As EchoErrorEventHandler
#End Region

#End Region

#Region " Constructors "

  ' ***** Constructors *****
  Public Sub New(ByVal sDwnldAddr As String, ByVal sSaveTo As String, ByVal sUserName As String, ByVal sPwd As String, ByVal sKey As String, ByVal sProxyIP As String, ByVal iProxyPort As Integer, ByVal sProxyUserName As String, ByVal sProxyPwd As String, ByVal sUserID As String, Optional ByVal iUseProxy As Int16 = 1)
    Try

      m_sRawURL = sDwnldAddr
      m_sRawSaveTo = sSaveTo
      m_sUserName = sUserName
      m_sPwd = sPwd
      m_sKey = sKey
      m_sUSERID = sUserID

      m_iUseProxy = iUseProxy

      m_sProxyIP = sProxyIP
      m_iProxyPort = iProxyPort
      m_sProxyUserName = sProxyUserName
      m_sProxyPwd = sProxyPwd

      RaiseEvent EchoStatus(m_sKey, "FTP Download initialized")
    Catch ex As Exception
      ErrorLog(ex)
      RaiseEvent EchoError(ex, m_sKey)
    End Try
  End Sub

#End Region

#Region " Sub-routines for Starting and Canceling the Download "


  ' ***** Sub: EndGetStreamCallback *****
  Private Sub EndGetStreamCallback(ByVal ar As IAsyncResult)
    Dim state As FtpState = DirectCast(ar.AsyncState, FtpState)
    Dim sResponseStatus As String = String.Empty
    Try
      'Get Response Details and copy to Destination location
      g_AutoDownload.Add(String.Format("EndGetStreamCallback Start, Completed:{0}", ar.IsCompleted))
      Using response As FtpWebResponse = DirectCast(state.Request.EndGetResponse(ar), FtpWebResponse)

        Using responseStream As Stream = response.GetResponseStream()
          Using reader As New BinaryReader(responseStream)
            Using writer As New BinaryWriter(File.Open(state.FileName, FileMode.Create))
              Dim buffer As Byte() = New Byte(2047) {}
              Dim readBytes As Integer = reader.Read(buffer, 0, buffer.Length)

              ' The first read is counted before the loop, and each later read adds its count,
              ' including the final 0.
              m_iRecdBytes = readBytes
              Do While Not readBytes = 0

                writer.Write(buffer, 0, readBytes)
                readBytes = reader.Read(buffer, 0, buffer.Length)

                m_iRecdBytes += readBytes
                ' "/" is floating division in VB, so the percentage is not truncated early: 1024
                ' of 4096 bytes gives 25. m_iTotalBytes is above 0 here, because PerformDownload
                ' checks it before starting.
                RaiseEvent EchoProgress(m_sKey, CInt((m_iRecdBytes / m_iTotalBytes) * 100), m_iTotalBytes, m_iRecdBytes)

              Loop
              writer.Close()
            End Using
            reader.Close()
          End Using
          responseStream.Close()
        End Using
      End Using

      ' Reading of Response is complete. Request the final response, which signals waiting threads that download is complete.
      g_AutoDownload.Add(String.Format("EndGetStreamCallback End , Completed:{0}", ar.IsCompleted))
      ' A second BeginGetResponse is needed because OperationComplete is set only in
      ' EndGetResponseCallback, after the final FTP status has been read.
      state.Request.BeginGetResponse(New AsyncCallback(AddressOf EndGetResponseCallback), state)

    Catch e As WebException
      ErrorLog(e)
      ' CancelDownload calls Abort, which surfaces here as "The request was aborted".
      ' CancelDownload has already signalled completion, so that case is only logged. The match
      ' depends on the English message text.
      If Not e.Message.StartsWith("The request was aborted") Then
        state.Exception = e
        state.OperationComplete.Set()
        RaiseEvent EchoError(e, m_sKey)
      End If
    Catch ex As Exception
      ErrorLog(ex)
      ' Set completion event with the exception so waiting thread will also get notified of error.
      state.Exception = ex
      state.OperationComplete.Set()
      RaiseEvent EchoError(ex, m_sKey)
    End Try
  End Sub

  ' ***** Sub: EndGetResponseCallback(): This call back method is called upon completion of GetResponse Async Operation *****
  Private Sub EndGetResponseCallback(ByVal ar As IAsyncResult)
    Dim state As FtpState = DirectCast(ar.AsyncState, FtpState)
    Dim response As FtpWebResponse = Nothing
    Try
      g_AutoDownload.Add(String.Format("EndGetResponseCallback Start, Completed:{0}", ar.IsCompleted))
      response = state.Request.EndGetResponse(ar)      ' this is necessary to ensure download is complete
      response.Close()

      state.Status = response.StatusDescription

      ' Signal the main application thread that current operation is complete.
      state.OperationComplete.Set()
      g_AutoDownload.Add(String.Format("EndGetResponseCallback End , statusdesc:{0}, StatusCode:{1}, BannerMessage:{2}", response.StatusDescription, response.StatusCode, response.BannerMessage.ToString))
    Catch ex As Exception
      ErrorLog(ex)
      state.Exception = ex
      state.OperationComplete.Set()
      RaiseEvent EchoError(ex, m_sKey)
    End Try
  End Sub


  ' ***** Sub: StartDownload *****
  Public Sub StartDownload()
    Try
      m_state = New FtpState()
      m_waitObject = New ManualResetEvent(False)
      'get Right URL & Save To Location as per the DtString & Key defined
      Dim thGetURL As New Thread(New ThreadStart(AddressOf GetRightURL))
      thGetURL.Start()
      Dim thDownload As New Thread(New ThreadStart(AddressOf PerformDownload))
      thDownload.Start()
    Catch ex As Exception
      ErrorLog(ex)
      RaiseEvent EchoError(ex, m_sKey)
    End Try
  End Sub

  ''' <summary>
  ''' Runs on its own thread. It resolves the final URL and file size and must always reach
  ''' m_waitObject.Set so that PerformDownload can continue.
  ''' </summary>
  Private Sub GetRightURL()
    Try
      ' get the target file name
      g_AutoDownload.Add(String.Format("GetRightURL , SessionID:{0}, URL:{1}", g_sSessionID, m_sRawURL))
      Dim sFinalURL As String = AssignDt(m_sRawURL, m_Date)
      ' For "<<ddMM>>0000.md" URLs the date comes from the server listing, and dtNseCurrFile keeps
      ' the date actually used so the save path can match it. If the listing fails, the URL falls
      ' back to m_Date.
      If m_sRawURL.Contains("<<ddMM>>0000.md") Then
        sFinalURL = bhavcopynsecurr(m_Date, m_sRawURL)
        If sFinalURL Is Nothing Then
          sFinalURL = AssignDt(m_sRawURL, m_Date)
          dtNseCurrFile = m_Date
        End If
      Else
        dtNseCurrFile = m_Date
      End If

      sFinalURL = AssignUsr(sFinalURL, m_sUSERID)

      g_AutoDownload.Add(String.Format("GetRightURL, SessionID:{0}, FinalURL:{1}", g_sSessionID, sFinalURL))

      Dim i As Integer = 1
      While 1 = 1
        'This is for Security Master Download where the file name continues like BSE421.ZIP and BSE424.ZIP...
        'ASsume that only for master URLS we assign a wildcard character *

        m_uriSource = New Uri(sFinalURL)
        g_AutoDownload.Add(String.Format("SessionID:{0}, FinalURL:{1}", g_sSessionID, sFinalURL))

        Dim sFName As String = sFinalURL.Substring(sFinalURL.LastIndexOf("/") + 1)
        Dim sPath As String = sFinalURL.Substring(0, sFinalURL.LastIndexOf("/") + 1)

        ' A '*' after the first character marks a file name with variants. "ABC*.ZIP" is tried
        ' first as "ABC-.ZIP", then as "ABC.ZIP" if the first probe reports size 0.
        If sFName.IndexOf("*") > 0 Then

          m_uriSource = New Uri(sPath + sFName.Replace("*", "-"))
          RaiseEvent EchoStatus(m_sKey, "Checking if " & sFinalURL & " exists")
          m_iTotalBytes = GetDownloadSize()

          If m_iTotalBytes = 0 Then
            m_uriSource = New Uri(sPath + sFName.Replace("*", ""))
            RaiseEvent EchoStatus(m_sKey, "Checking if " & sFinalURL & " exists")
            m_iTotalBytes = GetDownloadSize()
          End If
        Else
          m_uriSource = New Uri(sFinalURL)
          RaiseEvent EchoStatus(m_sKey, "Checking if " & sFinalURL & " exists")
          g_AutoDownload.Add(String.Format("Checking if " & sFinalURL & " exists"))
          m_iTotalBytes = GetDownloadSize()
        End If

        ' Unless Look4TimeStamp is set, the loop stops as soon as the file exists or previous-date
        ' lookup is off. Otherwise it steps m_Date back one day per pass, for at most 10 tries
        ' counting the first.
        m_bFileExists = Not (m_iTotalBytes = 0)
        If m_bLook4TimeStamp Then
          m_bFileExists = Not (m_iTotalBytes = 0)
        ElseIf m_bFileExists OrElse Not m_bLook4PrevDt Then
          Exit While
        End If
        m_Date = DateAdd(DateInterval.Day, -1, m_Date)
        sFinalURL = AssignDt(m_sRawURL, m_Date)
        sFinalURL = AssignUsr(sFinalURL, m_sUSERID)
        i += 1
        If i > 10 Then
          Exit While
        End If
      End While
      RaiseEvent EchoStatus(m_sKey, "Starting download for " & sFinalURL)
      g_AutoDownload.Add(String.Format("GetRightURL, SessionID:{0}, FinalURL:{1}", g_sSessionID, sFinalURL))
      'Signal that the download can start
      m_waitObject.Set()
    Catch ex As Exception
      ErrorLog(ex)
      m_state.Exception = ex
      RaiseEvent EchoError(ex, m_sKey)
      m_waitObject.Set()
    End Try
  End Sub

  ''' <summary>
  ''' Lists the dated URL with the FTP LIST command and walks back one day at a time, updating
  ''' dtNseCurrFile with the date tried.
  ''' </summary>
  Private Function bhavcopynsecurr(ByVal dtStart As Date, ByVal sRawURL As String) As String
    Try
      Dim dtNsecurr As Date
      Dim sFinalURL As String

      dtNsecurr = dtStart

      dtNseCurrFile = dtStart

      sFinalURL = AssignDt(sRawURL, dtNsecurr)

      Do While True

        Dim bhavrequest As FtpWebRequest = CType(WebRequest.Create(sFinalURL), FtpWebRequest)

        bhavrequest.Credentials = New NetworkCredential("<ftp-user>", "<ftp-password>")
        bhavrequest.Method = "LIST"


        Dim bhavresponse As WebResponse = bhavrequest.GetResponse()
        Dim sr As StreamReader = New StreamReader(bhavresponse.GetResponseStream())
        Try

          Dim Name As String = sr.ReadLine()

          ' Characters 7–8 of the first listing line are read as a two-digit year. Only a year equal
          ' to the current one accepts the URL; otherwise the date moves back one day. The loop has
          ' no limit of its own and ends only on a match or an exception; an exception, including a
          ' line shorter than 8 characters, makes the function return Nothing.
          If CDbl("20" + Name.Substring(6, 2)) = DateTime.Today.Year Then

            bhavrequest.GetResponse.Close()
            bhavcopynsecurr = sFinalURL
            Exit Do

          Else
            bhavrequest.GetResponse.Close()
          End If
        Finally
          sr.Close()
          bhavresponse.Close()
        End Try

        dtNsecurr = dtNsecurr.AddDays(-1)

        dtNseCurrFile = dtNsecurr

        sFinalURL = AssignDt(sRawURL, dtNsecurr)
      Loop
    Catch ex As Exception
      ErrorLog(ex)
    End Try
  End Function

  ' Stream the request contents to the response stream.
  Private Sub PerformDownload()
    Try
      ' wait for the download url to be determined and file datestamp in case previous dt is to be looked for
      m_waitObject.WaitOne()
      ' GetDownloadSize returns -1 on errors other than not-found. That leaves m_bFileExists true
      ' but fails the m_iTotalBytes > 0 test, so such a failure raises neither a download nor
      ' FileNotFound here; it has already been reported through EchoError.
      If m_bFileExists AndAlso m_iTotalBytes > 0 AndAlso m_state.Exception Is Nothing Then
        m_sSaveTo = AssignDt(m_sRawSaveTo, m_Date)

        ' m_sFileName is the name GetDownloadSize last probed successfully, so a wildcard URL
        ' saves under the variant that answered, inside the folder of the save-to path.
        If Not m_sFileName = "" Then
          m_sSaveTo = getPath(m_sSaveTo) & m_sFileName
        End If

        If m_sRawSaveTo.Contains("<<ddMM>>0000.md") Then
          m_sSaveTo = AssignDt(m_sRawSaveTo, dtNseCurrFile)
        End If

        m_sSaveTo = AssignUsr(m_sSaveTo, m_sUSERID)
        m_FTPClient = CreateFTPClient(WebRequestMethods.Ftp.DownloadFile)

        m_state.Request = m_FTPClient
        m_state.FileName = m_sSaveTo

        ' From here on the wait follows OperationComplete, which is signalled only by the
        ' callbacks or by CancelDownload.
        m_waitObject = m_state.OperationComplete

        ' Do processing here to initiate download. Also setup the response callback method
        m_FTPClient.BeginGetResponse(New AsyncCallback(AddressOf EndGetStreamCallback), m_state)
        m_bDwnldStarted = True
        ' wait for end of output stream, which would indicate completion of the download (or an error).
        RaiseEvent EchoStatus(m_sKey, "Downloading " & URLFileName)
        m_waitObject.WaitOne()

        If Not m_state.Cancelled Then
          If Not m_state.Exception Is Nothing Then
            ErrorLog(m_state.Exception)
            RaiseEvent EchoError(m_state.Exception, m_sKey)
          Else
            RaiseEvent DownloadCompleted(m_sKey, m_sSaveTo)
          End If
        Else
          RaiseEvent DownloadCancelled(m_sKey, m_sSaveTo)
        End If
      ElseIf Not m_bFileExists Then
        RaiseEvent FileNotFound(m_sKey)
      End If
    Catch ex As Exception
      ErrorLog(ex)
    End Try
  End Sub

  ' Cancel method: This method is called by the main application to abort the current download operation.
  Public Sub CancelDownload()
    Try
      ' If StartDownload was never called, m_state is Nothing and the exception is reported
      ' through EchoError. Before PerformDownload creates the request, m_FTPClient is Nothing and
      ' Abort throws after the flags are already set.
      m_state.Status = "Download Cancelled by user"
      m_state.Cancelled = True
      m_state.OperationComplete.Set()
      m_FTPClient.Abort()
    Catch ex As Exception
      ErrorLog(ex)
      RaiseEvent EchoError(ex, m_sKey)
    End Try
  End Sub
  ' CreateFTPClient: Helper method that creates and returns a configured FtpWebRequest object,
  '                  that is then used for FTP downloading.

#End Region

#Region " Supporting Sub-routines "

  ''' <summary>
  ''' Returns Nothing on any failure; GetDownloadSize checks for that before sending the request.
  ''' </summary>
  Private Function CreateFTPClient(ByVal sMethod As String) As FtpWebRequest

    Try

      Dim client As FtpWebRequest = CType(WebRequest.Create(m_uriSource), FtpWebRequest)

      Try
        client.Credentials = New NetworkCredential(m_sUserName, m_sPwd)
        ' Clearing Proxy stops the system default proxy from being used. A proxy is applied only
        ' when UseProxy is on and an IP and a non-zero port are given.
        client.Proxy = Nothing
        ' Proxy: Normally not required. Most FTP requests are not routed through proxy.
        If UseProxy Then
          If m_sProxyIP <> "" AndAlso m_iProxyPort <> 0 Then
            client.Proxy = New WebProxy(m_sProxyIP, m_iProxyPort)
            g_AutoDownload.Add(String.Format("WithProxy1 SessionID:{0}, URL:{1}, ProxyIP:{2}, ProxyPort:{3}, ProxyUserName:{4}, ProxyPwd:{5}, Port:{6}", g_sSessionID, m_uriSource.AbsolutePath, m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****", client.ServicePoint.Address.Port))
          End If
          If client.Proxy IsNot Nothing AndAlso m_sProxyUserName <> "" AndAlso m_sProxyPwd <> "" Then
            client.Proxy.Credentials = New NetworkCredential(m_sProxyUserName, m_sProxyPwd)
            g_AutoDownload.Add(String.Format("WithProxy2  SessionID:{0}, URL:{1}, ProxyIP:{2}, ProxyPort:{3}, ProxyUserName:{4}, ProxyPwd:{5}, Port:{6}", g_sSessionID, m_uriSource.AbsolutePath, m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****", client.ServicePoint.Address.Port))
          End If
          g_AutoDownload.Add(String.Format("WithProxy3 SessionID:{0}, URL:{1}, ProxyIP:{2}, ProxyPort:{3}, ProxyUserName:{4}, ProxyPwd:{5}, Port:{6}", g_sSessionID, m_uriSource.AbsolutePath, m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****", client.ServicePoint.Address.Port))
        Else
          g_AutoDownload.Add(String.Format("WithoutProxy SessionID:{0}, URL:{1}, ProxyIP:{2}, ProxyPort:{3}, ProxyUserName:{4}, ProxyPwd:{5}, Port:{6}", g_sSessionID, m_uriSource.AbsolutePath, m_sProxyIP, m_iProxyPort, m_sProxyUserName, "****", client.ServicePoint.Address.Port))
        End If


      Catch e As WebException
        RaiseEvent InvalidCredentials(m_sKey)
        ErrorLog(e)
        Return Nothing
      Catch ex As Exception
        ErrorLog(ex)
        Return Nothing
      End Try

      ' Specify other connection properties if needed
      client.Timeout = 10000
      client.ReadWriteTimeout = 10000
      client.KeepAlive = False
      client.UseBinary = True
      client.UsePassive = False
      client.Method = sMethod

      'Turn off UseBinary if you need to transfer a text file such as a .txt file and you 
      'need to open it once it is on your local computer. Otherwise, setting it to 
      'false will throw out an error. Also note, that 
      'this does slow down your transfer! So you might want to zip up the files (if you 
      'have a lot of them, or the file sizes are considerably large.
      'Turned off UsePassive since we may be downloading through a Firewall.


      Return client

    Catch ex As Exception
      ErrorLog(ex)
      RaiseEvent EchoError(ex, m_sKey)
    End Try
    Return Nothing

  End Function

  ' GetDownloadSize: Helper method that obtains the size of the file to be downloaded. It is useful
  '                  for providing download progress information.
  Private Function GetDownloadSize() As Long
    Dim bytes As Long
    Try

      System.Windows.Forms.Application.DoEvents()
      Dim getSizeRequest As FtpWebRequest = CreateFTPClient(WebRequestMethods.Ftp.GetFileSize)
      System.Windows.Forms.Application.DoEvents()
      If Not getSizeRequest Is Nothing Then

        getSizeRequest.Method = WebRequestMethods.Ftp.GetFileSize

        System.Windows.Forms.Application.DoEvents()
        Using response As FtpWebResponse = CType(getSizeRequest.GetResponse(), FtpWebResponse)
          g_AutoDownload.Add("MSG: CODE:" & CStr(response.StatusCode) & ", MSg:" & response.StatusDescription)

          System.Windows.Forms.Application.DoEvents()

          bytes = response.ContentLength
          m_sFileName = getSizeRequest.RequestUri.AbsolutePath.Substring(getSizeRequest.RequestUri.AbsolutePath.LastIndexOf("/") + 1)
        End Using

        getSizeRequest = Nothing

      End If
    Catch ex As Exception
      ErrorLog(ex)
      ' Only the FTP 550 reply, matched by its English message, counts as "file not found" and
      ' returns 0. Any other failure returns -1 and stores the exception in m_state, which stops
      ' PerformDownload from starting.
      If ex.Message.StartsWith("The remote server returned an error: (550) File unavailable (e.g., file not found, no access).") Then
        Return 0
      Else
        m_state.Exception = ex
        RaiseEvent EchoError(ex, m_sKey)
        Return -1
      End If
    End Try
    Return bytes

  End Function

  ' ***** Function: AssignDt()
  ' This function fills in the date in the Url & Save To path.
  ' It scans the string provided for <<>> patterns
  ' and replaces each with the date formatted as the pattern's text, in upper case.
  Private Function AssignDt(ByVal sText As String, ByVal dt As Date) As String
    Try
      ' The capturing group makes Regex.Split keep each <<...>> token as its own element. Each
      ' token's inner text is then used as a date format and upper-cased, so "<<ddMMM>>" on the
      ' 5th of March becomes "05MAR". Text outside the tokens is kept as is.
      Dim strs As String() = Regex.Split(sText, "(<<.*?>>)")

      For i As Integer = 0 To strs.Length - 1
        If strs(i).StartsWith("<<") Then
          strs(i) = dt.ToString(Regex.Replace(strs(i), "<<|>>", "")).ToUpper()
        End If
      Next

      Return String.Join("", strs)

    Catch ex As Exception
      ErrorLog(ex)
      Return String.Empty
    End Try
  End Function

  ' ***** Function: AssignUsr()
  ' This function updates the Url & Save To path with the USERID
  ' accordingly.
  Public Function AssignUsr(ByVal sText As String, ByVal sUsr As String) As String
    Try
      Return Replace(sText, "[USERID]", sUsr)
    Catch ex As Exception
      ErrorLog(ex)
      Return String.Empty
    End Try
  End Function


  Private Function getPath(ByVal sFilePath As String) As String
    Dim sPath As String = ""
    Try
      Dim iPos As Integer
      ' '/' is changed to '\' only to find the last separator. The replacement is one character
      ' for one, so the index is still valid in the original string. "D:/files\a.txt" gives
      ' "D:/files\", and a path with no separator is returned whole.
      iPos = Replace(sFilePath, "/", "\").LastIndexOf("\")

      If Not iPos = -1 Then
        sPath = sFilePath.Substring(0, iPos + 1)
      Else
        sPath = sFilePath
      End If
    Catch ex As Exception
      ErrorLog(ex)
    End Try
    Return sPath
  End Function

#End Region

End Class
