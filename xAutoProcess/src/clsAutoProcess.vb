' Runs a repeating cycle that finds the next span file to fetch, downloads it into a SPAN folder
' under the application directory, and reports progress and results to a frmAutoProcess window.
' StartAutoProcess must run first, because it creates the form, hands it the segment and
' connection string, and hooks its events. The form's evAutoDownloadndUpload event calls
' AutoDownloadndUpload, which uses m_bIsinProcess as a busy flag so that one file is handled at a
' time. Download callbacks from clsAutoUpdate update the form and clear the flag on failure, and
' the form's SpanDownloaded event is re-raised here with the segment attached.
Imports xHawkEyeStructures
Imports ClassLibrary.mdlCommon
Imports System.Windows.Forms
Imports System.IO


Public Class clsAutoProcess
    Public m_sURL As String = ""
    ''' <summary>
    ''' Raised after the form reports a finished span, carrying the stored segment name and value
    ''' alongside the file path.
    ''' </summary>
    Public Event SpanDownloaded(ByVal sFilePath As String, ByVal Segment As String, ByVal seg As xHawkEyeStructures.Custom.ExchSegment)
    Public Event xAutoProcessClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    ''' <summary>
    ''' Shared by every method below; most of them use it without a null check, so StartAutoProcess
    ''' must have run first.
    ''' </summary>
    Public WithEvents m_ofrmAutoPRocess As frmAutoProcess
    Public m_sLastSpanFlNm As String = ""
    Public m_sUsrName As String
    Public m_sPwd As String
    Public m_sExch As String
    ''' <summary>
    ''' Busy flag: while True, AutoDownloadndUpload does nothing, so a second download cannot start
    ''' over the first.
    ''' </summary>
    Public m_bIsinProcess As Boolean
    Public m_sConnStr1 As String
    Public m_sConStr As String
    Private m_Segment As String
    Private m_Seg As xHawkEyeStructures.Custom.ExchSegment

    Public Delegate Sub dgm_dnld_ProgressCallback(ByVal sender As Object, _
                                         ByVal e As System.Net.DownloadProgressChangedEventArgs, ByVal key As String)
    Public Delegate Sub dgm_dnld_ProgressCallbackFTP(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)

    ''' <summary>
    ''' The getter returns the busy flag itself, so it reads True while a cycle is in progress.
    ''' Setting True tells the form the upload is done and clears the flag, while setting False
    ''' marks the process busy.
    ''' </summary>
    Public Property isSpanUploadDn() As Boolean
        Get
            Return m_bIsinProcess
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                m_ofrmAutoPRocess.SpanUploadDone()
            End If
            m_bIsinProcess = Not value
        End Set

    End Property
    Public Property Segment() As String
        Get
            Return m_Segment
        End Get
        Set(ByVal value As String)
            ' The segment name also becomes m_sExch, which AutoDownloadndUpload passes to
            ' GetNextFile2Download and CreateURL.
            m_Segment = value
            Me.m_sExch = value
        End Set
    End Property

    Public Property Seg() As xHawkEyeStructures.Custom.ExchSegment
        Get
            Return m_Seg
        End Get
        Set(ByVal value As xHawkEyeStructures.Custom.ExchSegment)
            m_Seg = value
        End Set
    End Property


    ''' <summary>
    ''' Segment, Seg and m_sConStr are handed to the new form at this point, so they must be set
    ''' before the call.
    ''' </summary>
    Public Sub StartAutoProcess(ByVal oMDIFrm As System.Windows.Forms.Form)

        Try
            m_ofrmAutoPRocess = New frmAutoProcess
            m_ofrmAutoPRocess.MdiParent = oMDIFrm
            m_ofrmAutoPRocess.Segment = m_Segment
            m_ofrmAutoPRocess.Seg = m_Seg
            m_ofrmAutoPRocess.m_sConStr = m_sConStr

            ' The form reports only a file path; SpanDownloadComplete adds the segment before
            ' re-raising it.
            AddHandler m_ofrmAutoPRocess.SpanDownloaded, AddressOf SpanDownloadComplete
            m_ofrmAutoPRocess.Show()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
    Private Sub SpanDownloadComplete(ByVal sFilePath As String)
        Try

            RaiseEvent SpanDownloaded(sFilePath, m_Segment, m_Seg)
        Catch ex As Exception
            ErrorLog(ex)

        End Try
    End Sub


    ''' <summary>
    ''' The sender and e arguments are not read, which lets the form's event handler pass Nothing
    ''' for both.
    ''' </summary>
    Public Sub AutoDownloadndUpload(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        Try
            Dim sDnPath As String
            If Not m_bIsinProcess Then
                ' The form's timer is stopped while the next file is looked up, so its ticks
                ' cannot start overlapping cycles.
                m_ofrmAutoPRocess.Stoptimer()
                m_bIsinProcess = True

                If Not IsNothing(m_ofrmAutoPRocess) Then
                    m_ofrmAutoPRocess.LastSpanUploaded()
                End If


                Dim dtStrTime As DateTime = DateTime.Now

                MaintainLog("Started Checking for Span")
                m_ofrmAutoPRocess.m_sFl2Dn = GetNextFile2Download(m_sExch, m_sConStr, m_Seg)
                ' When no file is pending, this clears the busy flag and restarts the timer before
                ' returning.
                If m_ofrmAutoPRocess.m_sFl2Dn = "" Then
                    m_bIsinProcess = False
                    m_ofrmAutoPRocess.Starttimer()
                    Exit Sub
                End If

                MaintainLog("Next Span 2 be downloaded" + " " + m_ofrmAutoPRocess.m_sFl2Dn)
                ' The download address is built from the file name, base URL, credentials,
                ' exchange, connection string and segment.
                sDnPath = CreateURL(m_ofrmAutoPRocess.m_sFl2Dn, m_sURL, m_sUsrName, m_sPwd, m_sExch, m_sConStr, m_Seg)
                If Not IsNothing(m_ofrmAutoPRocess) Then
                    m_ofrmAutoPRocess.updateProgress("Checking availability for " & m_ofrmAutoPRocess.m_sFl2Dn & " ...")
                End If

                MaintainLog("Checking for availability of file " + m_ofrmAutoPRocess.m_sFl2Dn)
                ' Files land in StartupPath\SPAN\<next file name>, and the folder is created on
                ' first use.
                If Directory.Exists(Application.StartupPath + "\SPAN") = False Then
                    Directory.CreateDirectory(Application.StartupPath + "\SPAN")
                End If

                Dim sDnldPath As String = Application.StartupPath + "\SPAN\" & m_ofrmAutoPRocess.m_sFl2Dn
                m_ofrmAutoPRocess.m_sDnldPATH = sDnldPath

                Dim m_dnld As clsAutoUpdate = New clsAutoUpdate(0, "SPAN", sDnPath, m_ofrmAutoPRocess.m_sFl2Dn, _
                      ".zip", ".spn", _
                      True, True, "", _
                      0, 0, 0, 0, _
                      "Span", 0, "", "*.*", "", "", "Span1", gblVar.ProxyIP, gblVar.ProxyPort, gblVar.ProxyUserName, gblVar.ProxyPwd)

                MaintainLog("Starting Download process for " + m_ofrmAutoPRocess.m_sFl2Dn)
                AddHandler m_dnld.CompleteCallback, AddressOf m_dnld_CompleteCallback
                AddHandler m_dnld.ProgressCallback, AddressOf m_dnld_ProgressCallback


                AddHandler m_dnld.ProgressCallbackFTP, AddressOf m_dnld_ProgressCallbackFTP
                AddHandler m_dnld.CompleteCallbackFTP, AddressOf m_dnld_CompleteCallbackFTP
                AddHandler m_dnld.FileNotFoundFTP, AddressOf m_dnld_FileNotFoundFTP
                AddHandler m_dnld.EchoStatusFTP, AddressOf m_dnld_EchoStatusFTP

                ' The file is marked as in download only when StartDownload returns True, but the
                ' timer below restarts either way.
                If m_dnld.StartDownload(sDnldPath, m_sUsrName, m_sPwd) = True Then
                    m_dnld._FileStatus = FileStatus.FileInDownloadProcess
                    m_dnld.UpdateFileStatus(FileStatus.FileInDownloadProcess)
                End If
                ' The timer restarts as soon as the download starts. Only the not-found, no-file and
                ' error paths in this class clear the busy flag; a successful download leaves it set until
                ' isSpanUploadDn is set True.
                m_ofrmAutoPRocess.Starttimer()

            End If


        Catch ex As Exception
            ' Any exception clears the busy flag and restarts the timer, so a later tick can try
            ' again.
            ErrorLog(ex)
            m_bIsinProcess = False
            If Not IsNothing(m_ofrmAutoPRocess) Then
                m_ofrmAutoPRocess.Starttimer()
            End If
        End Try

    End Sub
    Private Sub m_ofrmAutoPRocess_evAutoDownloadndUpload() Handles m_ofrmAutoPRocess.evAutoDownloadndUpload
        Try
            ' Nothing is passed for both arguments, which AutoDownloadndUpload does not use.
            AutoDownloadndUpload(Nothing, Nothing)

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    Public Sub m_dnld_CompleteCallback(ByVal sender As Object, _
                                       ByVal e As System.ComponentModel.AsyncCompletedEventArgs, ByVal key As String)
        Try
            MaintainLog("Download done")
            ' An error with an empty message counts as success, just like no error. Any other
            ' error, such as one with the message "404", clears the busy flag and tells the form
            ' the file is unavailable.
            If Not IsNothing(e.Error) AndAlso e.Error.Message = "" Then
                If Not IsNothing(m_ofrmAutoPRocess) Then
                    m_ofrmAutoPRocess.DownloadComplete("")
                End If

            Else
                If IsNothing(e.Error) Then
                    If Not IsNothing(m_ofrmAutoPRocess) Then
                        m_ofrmAutoPRocess.DownloadComplete("")
                    End If

                Else
                    m_bIsinProcess = False
                    If Not IsNothing(m_ofrmAutoPRocess) Then
                        m_ofrmAutoPRocess.FileNotAvlb()
                    End If

                End If

            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Unlike the HTTP path, which passes an empty string, this passes the downloaded file name to
    ''' the form. The busy flag stays set.
    ''' </summary>
    Public Sub m_dnld_CompleteCallbackFTP(ByVal key As String, ByVal sFile As String)
        Try
            MaintainLog("Download done")
            m_ofrmAutoPRocess.DownloadComplete(sFile)

        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
    Public Sub m_dnld_FileNotFoundFTP(ByVal key As String, ByVal sMsg As String)
        Try
            MaintainLog("File not Found")
            ' Clearing the flag lets the next tick look for a file again.
            m_bIsinProcess = False
            m_ofrmAutoPRocess.FileNotAvlb()
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub m_dnld_EchoStatusFTP(ByVal key As String, ByVal sMsg As String)
        Try
            MaintainLog(sMsg)
            m_ofrmAutoPRocess.updateStatus(sMsg)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub


    Public Sub m_dnld_ProgressCallback(ByVal sender As Object, _
                              ByVal e As System.Net.DownloadProgressChangedEventArgs, ByVal key As String)
        Try

            ' CInt throws OverflowException for byte counts above Int32.MaxValue. That exception
            ' is caught and logged, so the progress update is skipped.
            m_ofrmAutoPRocess.RefreshStat(CInt(e.TotalBytesToReceive), CInt(e.BytesReceived))
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    Public Sub m_dnld_ProgressCallbackFTP(ByVal Key As String, ByVal value As Integer, ByVal TotBytes As Long, ByVal BytesRecd As Long)
        Try

            m_ofrmAutoPRocess.RefreshStat(CInt(TotBytes), CInt(BytesRecd))
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Forwards the form's closing to whoever listens on this class.
    ''' </summary>
    Private Sub m_ofrmAutoPRocess_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles m_ofrmAutoPRocess.FormClosed
        Try
            RaiseEvent xAutoProcessClosed(sender, e)
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub
End Class
