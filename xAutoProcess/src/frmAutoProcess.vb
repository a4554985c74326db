' Runs a repeating cycle that downloads and uploads a SPAN file for one exchange segment, but the
' transfer work itself belongs to whoever handles evAutoDownloadndUpload. The form raises that
' event once at start-up and again on every tick of a one-minute System.Timers.Timer. Worker code
' reports back through public methods that re-invoke themselves on the UI thread when called from
' a timer thread, and these drive the status label, the progress bar and the last-upload label.
' DownloadComplete hands the file path on through SpanDownloaded. Segment and the public fields
' should be set before the form loads, because loading starts the timer and reads them.
Imports xHawkEyeStructures
Imports xHawkEyeStructures.Custom.ExchSegment

Public Class frmAutoProcess
    Public Delegate Sub evAutoDownloadndUploadEventHandler()
    Public Event evAutoDownloadndUpload As evAutoDownloadndUploadEventHandler
    ''' <summary>
    ''' Setting Segment picks the caption for both the form and the button. "SC" and "SC1" share one
    ''' caption. Any other code is shown in parentheses, so "XY" gives "Auto Download - Upload SPAN
    ''' ( XY ) ".
    ''' </summary>
    Public Property Segment() As String
        Get
            Return m_Segment
        End Get
        Set(ByVal value As String)
            m_Segment = value
            If value = "SN" Then
                Me.Text = "Auto Download - Upload SPAN (NSE-FNO)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (NSE-FNO)"
            ElseIf value = "MC" Then
                Me.Text = "Auto Download - Upload SPAN (MCX-Comm)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download - Upload SPAN (MCX-Comm)"
            ElseIf value = "SC" Or value = "SC1" Then
                Me.Text = "Auto Download - Upload SPAN (NSE-CURR)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (NSE-CURR)"
            ElseIf value = "TX" Then
                Me.Text = "Auto Download - Upload SPAN (MCX-CURR)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (MCX-CURR)"
            ElseIf value = "NX" Then
                Me.Text = "Auto Download - Upload SPAN (NCDEX)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (NCDEX)"
            Else
                Me.Text = "Auto Download - Upload SPAN ( " & m_Segment.ToString & " ) "
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN ( " & m_Segment.ToString & " ) "
            End If
        End Set
    End Property

    Private m_Segment As String
    Private mLastSpanFlNm As String
#Region "Declarations"
    Public Delegate Sub SpanDownloadedEventHandler(ByVal sFilePath As String)
    Public Event SpanDownloaded As SpanDownloadedEventHandler

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, not the UI thread. That is why
    ''' every method below that touches a control checks InvokeRequired first.
    ''' </summary>
    Public m_oTimer As New Timers.Timer

    ''' <summary>
    ''' Each delegate matches the signature of one UI method, so that method can pass itself to
    ''' Control.Invoke.
    ''' </summary>
    Private Delegate Sub dg_updateStatus(ByVal sMsg As String)
    Private Delegate Sub dg_updateProgress(ByVal sTxt As String)
    Private Delegate Sub dg_RefreshStat(ByVal iTotalBytes As Integer, ByVal iBytesRecd As Integer)
    Private Delegate Sub dg_DownloadComplete(ByVal sFileName As String)
    Private Delegate Sub dg_LastSpanUploaded()
    Private Delegate Sub dg_SpanUploadDone()
    Private Delegate Sub dg_FileNotAvlb()
    Private Delegate Sub dg_Stoptimer()
    Private Delegate Sub dg_Starttimer()

    ''' <summary>
    ''' These are set by the caller. m_sDnldPATH is the fallback path in DownloadComplete, m_sFl2Dn
    ''' is the file name shown in status text, and m_sConStr is passed to getLastSpanStatus.
    ''' </summary>
    Public m_sDnldPATH As String
    Public m_sFl2Dn As String
    Public m_sConStr As String
    Private m_seg As Custom.ExchSegment
    ''' <summary>
    ''' The caption here is still chosen from the m_Segment string, not from the new value.
    ''' m_seg.ToString is used only when m_Segment matches none of the known codes.
    ''' </summary>
    Public Property Seg() As Custom.ExchSegment
        Get
            Return m_seg
        End Get
        Set(ByVal value As Custom.ExchSegment)
            m_seg = value
            If m_Segment = "SN" Then
                Me.Text = "Auto Download - Upload SPAN (NSE-FNO)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (NSE-FNO)"
            ElseIf m_Segment = "MC" Then
                Me.Text = "Auto Download - Upload SPAN (MCX-Comm)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download - Upload SPAN (MCX-Comm)"
            ElseIf m_Segment = "SC" Or m_Segment = "SC1" Then
                Me.Text = "Auto Download - Upload SPAN (NSE-CURR)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (NSE-CURR)"
            ElseIf m_Segment = "TX" Then
                Me.Text = "Auto Download - Upload SPAN (MCX-CURR)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (MCX-CURR)"
            ElseIf m_Segment = "NX" Then
                Me.Text = "Auto Download - Upload SPAN (NCDEX)"
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (NCDEX)"
            Else
                Me.Text = "Auto Download - Upload SPAN ( " & m_seg.ToString & " ) "
                Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN ( " & m_seg.ToString & " ) "
            End If
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Disabling the button stops a second click from adding the Elapsed handler again, which would
    ''' raise the event twice per tick. Both interval branches give 60000 ms, one minute.
    ''' </summary>
    Private Sub btnStartUPLOADFNOSPAN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartUPLOADFNOSPAN.Click
        Try
            btnStartUPLOADFNOSPAN.Enabled = False
            AddHandler m_oTimer.Elapsed, AddressOf AutoDownloadndUpload
            If m_Segment = "TX" Then
                m_oTimer.Interval = 60000
            Else
                m_oTimer.Interval = 60000
            End If
            m_oTimer.Enabled = True
            m_oTimer.Start()
            ' The first pass runs at once, on the UI thread, instead of waiting a minute for the
            ' first tick. Later passes run on timer threads.
            AutoDownloadndUpload(sender, Nothing)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' e is Nothing for the direct call from the click handler. The handlers of
    ''' evAutoDownloadndUpload run synchronously on whichever thread called this method.
    ''' </summary>
    Sub AutoDownloadndUpload(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            RaiseEvent evAutoDownloadndUpload()
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Sub updateProgress(ByVal sTxt As String)
        Try
            ' Control.Invoke blocks the worker thread until the UI thread has run the delegate.
            ' Status updates therefore arrive in the order they were sent.
            If Me.InvokeRequired Then
                Dim d As New dg_updateProgress(AddressOf updateProgress)
                Me.Invoke(d, New Object() {sTxt})
            Else
                Me.lblstatus.Text = sTxt
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Sub LastSpanUploaded()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_LastSpanUploaded(AddressOf LastSpanUploaded)
                Me.Invoke(d)
            Else
                ' The label shows whatever text getLastSpanStatus builds from the last file name,
                ' the segment code, the connection string and the segment value.
                Me.lblSpanUploaded.Text = getLastSpanStatus(mLastSpanFlNm, m_Segment, m_sConStr, m_seg)
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Sub SpanUploadDone()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_SpanUploadDone(AddressOf SpanUploadDone)
                Me.Invoke(d)
            Else
                Me.lblSpanUploaded.Text = getLastSpanStatus(mLastSpanFlNm, m_Segment, m_sConStr, m_seg)

                Me.lblstatus.Text = " Span Uploaded "

                Me.lblstatus.Refresh()
                Me.lblSpanUploaded.Refresh()
                Me.PgbSPAN.Visible = False
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' sFileName is optional, so a caller with no name falls back to m_sDnldPATH. For example,
    ''' DownloadComplete("") raises SpanDownloaded(m_sDnldPATH).
    ''' </summary>
    Sub DownloadComplete(Optional ByVal sFileName As String = "")
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_DownloadComplete(AddressOf DownloadComplete)
                Me.Invoke(d, New Object() {sFileName})
            Else
                ' Setting Maximum to 0 is the reset that RefreshStat checks, so the next download
                ' sets the bar's size again from its own total.
                Me.PgbSPAN.Maximum = 0
                Me.PgbSPAN.Value = 0
                Me.lblstatus.Text = " File Downloaded "

                Me.lblstatus.Text = " Reading SPAN ..."
                Me.lblstatus.Refresh()
                ' SpanDownloaded is raised inside the UI-thread branch, so its subscribers read
                ' the SPAN file on the UI thread.
                RaiseEvent SpanDownloaded(ClassLibrary.mdlCommon.Conv2Str(IIf(sFileName <> "", sFileName, m_sDnldPATH)))
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Sub FileNotAvlb()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_FileNotAvlb(AddressOf FileNotAvlb)
                Me.Invoke(d)
            Else
                ' This resets the bar the same way as in DownloadComplete, so a check that finds
                ' no file leaves no stale size behind.
                Me.PgbSPAN.Maximum = 0
                Me.PgbSPAN.Value = 0
                ' "HH" is a 24-hour clock, so 14:05 shows as 14:05.
                Me.lblstatus.Text = m_sFl2Dn & " File Not Available. Checked on " & Now.ToString("dd-MMM-yyyy HH:mm:ss")
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    Sub updateStatus(ByVal sMsg As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_updateStatus(AddressOf updateStatus)
                Me.Invoke(d, New Object() {sMsg})
            Else
                Me.lblstatus.Text = sMsg
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stoptimer and Starttimer let worker code pause and resume the ticks from any thread, and
    ''' they are marshalled like the label updates. Enabled and Start/Stop set the same state, so
    ''' each pair is redundant but harmless.
    ''' </summary>
    Sub Stoptimer()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_Stoptimer(AddressOf Stoptimer)
                Me.Invoke(d)
            Else
                Me.m_oTimer.Enabled = False
                Me.m_oTimer.Stop()
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Sub Starttimer()
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_Starttimer(AddressOf Starttimer)
                Me.Invoke(d)
            Else
                Me.m_oTimer.Enabled = True
                Me.m_oTimer.Start()
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turning the timer off and detaching the handler stops further ticks from raising
    ''' evAutoDownloadndUpload on a closed form.
    ''' </summary>
    Private Sub frmAutoProcess_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Me.m_oTimer.Enabled = False
            RemoveHandler Me.m_oTimer.Elapsed, AddressOf AutoDownloadndUpload
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Proxy settings and the download folder are set only when the connection check passes, but
    ''' the cycle starts either way.
    ''' </summary>
    Private Sub frmAutoProcess_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If ValidConn() Then
                SetGlobalProxyVar()
                gblVar.DwnldPath = Application.StartupPath & "\Downloads"
            End If
            ' Calling the click handler directly starts the timer and disables the button, so the
            ' user never has to press it.
            Call btnStartUPLOADFNOSPAN_Click(btnStartUPLOADFNOSPAN, EventArgs.Empty)
            ' Setting Maximum to 0 arms the first-call setup in RefreshStat.
            Me.PgbSPAN.Maximum = 0
            LastSpanUploaded()
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Negative totals are ignored. On the first report after a reset, the bar takes its size from
    ''' the total and becomes visible. For example, a total of 2000000 with 500000 received fills a
    ''' quarter of the bar and shows "Bytes :-500000-2000000". A received count above Maximum makes
    ''' ProgressBar.Value throw, and that exception is logged by the Catch.
    ''' </summary>
    Public Sub RefreshStat(ByVal iTotalBytes As Integer, ByVal iBytesRecd As Integer)
        Try
            If Me.InvokeRequired Then
                Dim d As New dg_RefreshStat(AddressOf RefreshStat)
                Me.Invoke(d, New Object() {iTotalBytes, iBytesRecd})
            Else
                If iTotalBytes < 0 Then Exit Sub
                If Me.PgbSPAN.Maximum = 0 Then
                    Me.PgbSPAN.Maximum = iTotalBytes
                    Me.PgbSPAN.Visible = True
                End If
                Me.PgbSPAN.Value = iBytesRecd
                Me.PgbSPAN.Refresh()
                Me.lblstatus.Text = " Downloading " & m_sFl2Dn & " - Bytes :-" & iBytesRecd & "-" & iTotalBytes
                lblstatus.Refresh()
            End If
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The connection string is read from xHawkEye.udl in the startup folder and kept in
    ''' gblVar.ConnStr. If an exception is thrown, the function falls through the Catch and returns
    ''' False, the Boolean default.
    ''' </summary>
    Private Function ValidConn() As Boolean
        Try
            gblVar.ConnStr = New ClassLibrary.clsConnStr().GetConnectionString(Application.StartupPath & "\xHawkEye.udl")
            Return New ClassLibrary.clsADO().CheckConnection(gblVar.ConnStr)
        Catch ex As Exception
            Call ClassLibrary.mdlCommon.ErrorLog(ex)
        End Try
    End Function

End Class
