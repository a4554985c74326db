' Imports one exchange trade, order or scrip file, chosen by UploadType, by reading it in repeated
' passes until the reader asks to stop. btnStartReading_Click starts the first pass through
' ReadnUpdateFile. That method builds a fresh clsReadTrdFile, wires its events to this form and
' queues its ReadTrdFile on the thread pool. OnReadComplete then unwires that reader, keeps the
' unread tail in m_PrevData and arms tmrTrades so that ReadTrades starts the next pass 30 seconds
' later. OnStopReading ends the cycle by disposing the timer, setting m_iCurrState to 2 and
' closing the window. Worker-thread callbacks reach the controls through Invoke, and the per-type
' record counters and file paths live in shared globals.
Imports xHawkEyeStructures.mdlStructures
Imports ClassLibrary.mdlCommon
''' <summary>
''' The caller must set UploadType, MDIMenuItem and MDISupportMenuItem before the form loads,
''' because Load queries by the UploadType name and FormClosed touches both menu items.
''' </summary>
Public Class frmTradesImport

#Region "Declarations"
    ''' <summary>
    ''' Reader state that is handed to clsReadTrdFile and copied back from it. ReadTrades and
    ''' ReadTradesAll start a pass only while it is 0 or 1, and OnStopReading sets it to 2, which
    ''' blocks any further pass from either timer.
    ''' </summary>
    Private m_iCurrState As Integer = 0

    ''' <summary>
    ''' One-shot poll timer. It is created disarmed in btnStartReading_Click, re-armed for 30
    ''' seconds by each OnReadComplete, and disposed and set to Nothing by DisposeTmrTrades.
    ''' FormClosing treats a non-Nothing value as a sign that reading is active.
    ''' </summary>
    Private tmrTrades As System.Threading.Timer

    ''' <summary>
    ''' Timer for the full re-read, created only when gblVar.ReloadAllTrades is True; ReadTradesAll
    ''' acts on it only for the MCX and NCDEX upload types.
    ''' </summary>
    Private tmrTradesAll As System.Threading.Timer
    ''' <summary>
    ''' Path of the file the next reader opens. The UploadType setter, the FilePath setter and
    ''' SetUpXTBTag all write it, and whichever ran last wins.
    ''' </summary>
    Private m_sFileName As String
    ''' <summary>
    ''' Text left at the end of the previous pass (sRemData from OnReadComplete), handed to the next
    ''' reader as PrevData so a partly read line can be carried over; it is empty before the first
    ''' pass.
    ''' </summary>
    Private m_PrevData As String = String.Empty
    ''' <summary>
    ''' Milliseconds until the first ReadTradesAll call: 900000 is 15 minutes. frmTradesImport_Load
    ''' replaces it with a nonzero TimeInterval user setting.
    ''' </summary>
    Private m_iTimeInterval As Integer = 900000
    Private m_Seg As xHawkEyeStructures.Custom.ExchSegment
    ''' <summary>
    ''' The date in this log name is fixed when the form object is created, so a form left open past
    ''' midnight keeps writing to the earlier day's file.
    ''' </summary>
    Private m_ReadLinesLog As New ClassLibrary.clsWriteLog(Application.StartupPath & "\logs\ReadLinesLog_" & Now.ToString("yyyyMMdd") & ".txt")
    ''' <summary>
    ''' Per-type upload log, Nothing until btnStartReading_Click creates it; OnTrdReadLog skips
    ''' writing while it is Nothing.
    ''' </summary>
    Private m_TrdReadLog As ClassLibrary.clsWriteLog
    Private m_UploadType As eUploadType
    ''' <summary>
    ''' Setting the type also loads m_sFileName from that type's global path. NSEFNO and NSEFNOPro
    ''' share g_sNDFilePath, and a type with no branch here, such as SLBM, leaves m_sFileName as it
    ''' was. SetUpXTBTag may later replace the path with one from the FileImport table.
    ''' </summary>
    Public Property UploadType() As eUploadType
        Get
            Return m_UploadType
        End Get
        Set(ByVal Value As mdlCommon.eUploadType)
            m_UploadType = Value

            If m_UploadType = eUploadType.BSE Then
                m_sFileName = g_sBCFilePath
            ElseIf m_UploadType = eUploadType.BSEFNO Then
                m_sFileName = g_SBFFilePath
            ElseIf m_UploadType = eUploadType.BSESX Then
                m_sFileName = g_SBXFilePath
            ElseIf m_UploadType = eUploadType.NSE Then
                m_sFileName = g_sNCFilePath
            ElseIf m_UploadType = eUploadType.NSEFNO Then
                m_sFileName = g_sNDFilePath
            ElseIf m_UploadType = eUploadType.NSEFNOPro Then
                m_sFileName = g_sNDFilePath
            ElseIf m_UploadType = eUploadType.MCXTrades Then
                m_sFileName = g_sMXFilePath
            ElseIf m_UploadType = eUploadType.NCDEXTrades Then
                m_sFileName = g_sDXFilePath
            ElseIf m_UploadType = eUploadType.MCX Then
                m_sFileName = g_sMXScripFilePath
            ElseIf m_UploadType = eUploadType.NCDEX Then
                m_sFileName = g_sDXScripFilePath
            ElseIf m_UploadType = eUploadType.NSECurr Then
                m_sFileName = g_sCUFilePath
            ElseIf m_UploadType = eUploadType.Order Then
                m_sFileName = g_sOrderFilePath
            ElseIf m_UploadType = eUploadType.MCXCurrTrades Then
                m_sFileName = g_sTXFilePath
            ElseIf m_UploadType = eUploadType.ICEX Then
                m_sFileName = g_sICEXFilePath
            ElseIf m_UploadType = eUploadType.NSELSpot Then
                m_sFileName = g_sNSFilePath
            ElseIf m_UploadType = eUploadType.NCME Then
                m_sFileName = g_sNCMEFilePath
            ElseIf m_UploadType = eUploadType.MCXOrder Then
                m_sFileName = g_sMCXOrderFilePath
            ElseIf m_UploadType = eUploadType.ODINBSE Then
                m_sFileName = g_sODINBSEFilePath
            ElseIf m_UploadType = eUploadType.MCXSXCashTrades Then
                m_sFileName = g_sMCXSXTNFilePath
            ElseIf m_UploadType = eUploadType.MCXSXFNOTrades Then
                m_sFileName = g_sMCXSXTDFilePath
            ElseIf m_UploadType = eUploadType.DGCX Then
                m_sFileName = g_sDGCXFilePath
            ElseIf m_UploadType = eUploadType.IPSTA Then
                m_sFileName = g_sIPSTAFilePath
            ElseIf m_UploadType = eUploadType.MCXGU Then
                m_sFileName = g_sMCXGUFilePath
            ElseIf m_UploadType = eUploadType.MCXOIAlert Then
                m_sFileName = g_sMCXOIAlertFilePath
            ElseIf m_UploadType = eUploadType.MCXMarginAlert Then
                m_sFileName = g_sMCXMAAlertFilePath
            ElseIf m_UploadType = eUploadType.NseCommodity Then
                m_sFileName = g_sNseCommFilePath
            ElseIf m_UploadType = eUploadType.BseCommodity Then
                m_sFileName = g_sBseCommFilePath
            End If

        End Set
    End Property

    ''' <summary>
    ''' Mirror of the UploadType setter: it stores a chosen path in the global for the current type,
    ''' so the choice outlives this form, then copies it to m_sFileName for the next reader. Because
    ''' the global is picked by m_UploadType, UploadType must already be set.
    ''' </summary>
    Private WriteOnly Property FilePath() As String
        Set(ByVal value As String)
            If m_UploadType = eUploadType.BSE Then
                g_sBCFilePath = value
            ElseIf m_UploadType = eUploadType.BSEFNO Then
                g_SBFFilePath = value
            ElseIf m_UploadType = eUploadType.BSESX Then
                g_SBXFilePath = value
            ElseIf m_UploadType = eUploadType.NSE Then
                g_sNCFilePath = value
            ElseIf m_UploadType = eUploadType.NSEFNO Then
                g_sNDFilePath = value
            ElseIf m_UploadType = eUploadType.NSEFNOPro Then
                g_sNDFilePath = value
            ElseIf m_UploadType = eUploadType.MCX Then
                g_sMXScripFilePath = value
            ElseIf m_UploadType = eUploadType.NCDEX Then
                g_sDXScripFilePath = value
            ElseIf m_UploadType = eUploadType.MCXTrades Then
                g_sMXFilePath = value
            ElseIf m_UploadType = eUploadType.NCDEXTrades Then
                g_sDXFilePath = value
            ElseIf m_UploadType = eUploadType.NSECurr Then
                g_sCUFilePath = value
            ElseIf m_UploadType = eUploadType.Order Then
                g_sOrderFilePath = value
            ElseIf m_UploadType = eUploadType.MCXCurrTrades Then
                g_sTXFilePath = value
            ElseIf m_UploadType = eUploadType.ICEX Then
                g_sICEXFilePath = value
            ElseIf m_UploadType = eUploadType.NSELSpot Then
                g_sNSFilePath = value
            ElseIf m_UploadType = eUploadType.NCME Then
                g_sNCMEFilePath = value
            ElseIf m_UploadType = eUploadType.MCXOrder Then
                g_sMCXOrderFilePath = value
            ElseIf m_UploadType = eUploadType.ODINBSE Then
                g_sODINBSEFilePath = value
            ElseIf m_UploadType = eUploadType.MCXSXCashTrades Then
                g_sMCXSXTNFilePath = value
            ElseIf m_UploadType = eUploadType.MCXSXFNOTrades Then
                g_sMCXSXTDFilePath = value
            ElseIf m_UploadType = eUploadType.DGCX Then
                g_sDGCXFilePath = value
            ElseIf m_UploadType = eUploadType.IPSTA Then
                g_sIPSTAFilePath = value
            ElseIf m_UploadType = eUploadType.MCXGU Then
                g_sMCXGUFilePath = value
            ElseIf m_UploadType = eUploadType.MCXOIAlert Then
                g_sMCXOIAlertFilePath = value
            ElseIf m_UploadType = eUploadType.MCXMarginAlert Then
                g_sMCXMAAlertFilePath = value
            ElseIf m_UploadType = eUploadType.NseCommodity Then
                g_sNseCommFilePath = value
            ElseIf m_UploadType = eUploadType.BseCommodity Then
                g_sBseCommFilePath = value
            End If

            m_sFileName = value
        End Set
    End Property

    Private m_MDIMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Menu item that frmTradesImport_FormClosed re-enables; if it was never assigned, that Enabled
    ''' call throws and the error is only logged.
    ''' </summary>
    Public Property MDIMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return m_MDIMenuItem
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripMenuItem)
            m_MDIMenuItem = Value
        End Set
    End Property

    Private m_MDISupportMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Second menu item re-enabled on close, under the same rule as MDIMenuItem.
    ''' </summary>
    Public Property MDISupportMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Get
            Return m_MDISupportMenuItem
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripMenuItem)
            m_MDISupportMenuItem = Value
        End Set
    End Property

#End Region

    Private globaltrdfilter As String = "False"  'for NSE trade file: added while Upgrading to .Net

#Region "Windows"

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the user pick the file to read. The dialog starts in the folder and uses the filter
    ''' that SetUpXTBTag stored in the text box Tag; with no Tag it starts in c:\ with a blank
    ''' clsUploadData. Cancelling changes nothing.
    ''' </summary>
    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        Try
            Dim ofd As New OpenFileDialog
            Dim oUploadData As New clsUploadData

            oUploadData = CType(xtbFileName.Tag, clsUploadData)

            If oUploadData IsNot Nothing Then
                ofd.InitialDirectory = oUploadData.Folder
                ofd.Filter = oUploadData.Filter

            Else
                oUploadData = New clsUploadData
                ofd.InitialDirectory = "c:\"

            End If

            If ofd.ShowDialog = DialogResult.OK Then
                ' FilePath must be assigned before UpdateXtbTag, because UpdateXtbTag rebuilds the
                ' Tag from m_sFileName, which this assignment sets.
                FilePath = ofd.FileName
                UpdateXtbTag(oUploadData)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts reading for the current type. It picks the exchange segment and, for most exchange
    ''' trade types, checks through SpanFile.chkScripMasterUpload that the matching scrip master is
    ''' loaded, asking before it goes on without one. It then runs the first pass and chooses the
    ''' day's log path. Answering No leaves without starting a pass or creating a timer; otherwise
    ''' both timers are set up after the type branch.
    ''' </summary>
    Private Sub btnStartReading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartReading.Click
        Try
            Dim TradeReadFilePath As String = String.Empty
            btnPause.Enabled = True
            btnStartReading.Enabled = False
            If m_UploadType = eUploadType.NSE Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.CASH
                ' The two-letter code chooses which scrip master is checked; NSEFNO and NSEFNOPro
                ' both pass TD.
                If SpanFile.chkScripMasterUpload("TN") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        ' On the UI thread ReadnUpdateFile ends without a Return, so it yields 0
                        ' and this sum leaves the counter unchanged. The total on screen is
                        ' updated later by the reader through OnUpdLineCount.
                        g_iNCRecds = g_iNCRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iNCRecds.ToString
                        ' The yyMMdd suffix gives one upload log per type per day, so a second
                        ' start on the same day appends to the same name.
                        TradeReadFilePath = Application.StartupPath & "\logs\NSEUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iNCRecds = g_iNCRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iNCRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\NSEUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.NSEFNO Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.NSEFNO
                If SpanFile.chkScripMasterUpload("TD") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iNDRecds = g_iNDRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iNDRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\NSEFNOUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iNDRecds = g_iNDRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iNDRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\NSEFNOUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.MCXGU Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCX
                ' For MCXGU the scrip master check shows no prompt: both branches read the file
                ' alike.
                If SpanFile.chkScripMasterUpload("MN") = False Then
                    g_iMXGURecds = g_iMXGURecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iMXGURecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\MCXNewUploadLog" & Now.ToString("yyMMdd") & ".txt"
                Else
                    g_iMXGURecds = g_iMXGURecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iMXGURecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\MCXNewUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.NSEFNOPro Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.NSEFNO
                If SpanFile.chkScripMasterUpload("TD") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iNDPRecds = g_iNDPRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iNDRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\NSEFNOProUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iNDPRecds = g_iNDPRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iNDRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\NSEFNOProUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.NSECurr Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.CURR
                If SpanFile.chkScripMasterUpload("TU") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iCURecds = g_iCURecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iCURecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\NSECurrUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iCURecds = g_iCURecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iCURecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\NSECurrUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If

            ElseIf m_UploadType = eUploadType.MCXTrades Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCX
                If SpanFile.chkScripMasterUpload("TM") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iMXRecds = g_iMXRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iMXRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\MCXTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iMXRecds = g_iMXRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iMXRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\MCXTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.NCDEXTrades Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCDEX
                If SpanFile.chkScripMasterUpload("TE") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iDXRecds = g_iDXRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iDXRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\NCDEXTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iDXRecds = g_iDXRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iDXRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\NCDEXTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.Order Then
                ' Order, MCXCurrTrades and most types below (all but BSE, BSEFNO, BSESX and
                ' MCXSXCashTrades) start their pass with no scrip master check.
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.CASH
                g_iOrderRecds = g_iOrderRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iOrderRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\OrderUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.MCXCurrTrades Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXCURR
                g_iTXRecds = g_iTXRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iTXRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\MCXCurrTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                'To enable BSE off-line data upload.
            ElseIf m_UploadType = eUploadType.BSE Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSE
                If SpanFile.chkScripMasterUpload("TB") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iBCRecds = g_iBCRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iBCRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\BSEUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iBCRecds = g_iBCRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iBCRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\BSEUploadLog" & Now.ToString("yyMMdd") & ".txt"

                End If
            ElseIf m_UploadType = eUploadType.BSEFNO Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSEFNO
                If SpanFile.chkScripMasterUpload("BD") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iBFRecds = g_iBFRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iBFRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\BSEFNOTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iBFRecds = g_iBFRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iBFRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\BSEFNOTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.BSESX Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSECURR
                If SpanFile.chkScripMasterUpload("BU") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iBXRecds = g_iBXRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iBXRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\BSESXTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iBXRecds = g_iBXRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iBXRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\BSESXTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If
            ElseIf m_UploadType = eUploadType.ICEX Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.ICEX
                g_iICEXRecds = g_iICEXRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iICEXRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\ICEXTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.NSELSpot Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.NSELSPOT
                g_iNSRecds = g_iNSRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iNSRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\NSELSpotUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.NCME Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.NCME
                g_iNCMERecds = g_iNCMERecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iNCMERecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\NCMEUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.MCXOrder Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCX
                g_iMCXOrderRecds = g_iMCXOrderRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iMCXOrderRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\MCXOrderUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.ODINBSE Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSE
                g_iODINBSERecds = g_iODINBSERecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iODINBSERecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\ODINBSEUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.MCXSXCashTrades Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXCURR
                If SpanFile.chkScripMasterUpload("MU") = False Then
                    Dim iRetVal As Integer
                    iRetVal = MsgBox("ScripMaster Not Uploaded. Do you want to continue?", MsgBoxStyle.YesNo)
                    If iRetVal = MsgBoxResult.No Then
                        Exit Sub
                    Else
                        g_iMCXSXTNRecds = g_iMCXSXTNRecds + ReadnUpdateFile()
                        Me.lblCount.Text = g_iMCXSXTNRecds.ToString
                        TradeReadFilePath = Application.StartupPath & "\logs\MCXSXCashTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                    End If
                Else
                    g_iMCXSXTNRecds = g_iMCXSXTNRecds + ReadnUpdateFile()
                    Me.lblCount.Text = g_iMCXSXTNRecds.ToString
                    TradeReadFilePath = Application.StartupPath & "\logs\MCXSXCashTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
                End If

            ElseIf m_UploadType = eUploadType.MCXSXFNOTrades Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCXSXTD
                g_iMCXSXTDRecds = g_iMCXSXTDRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iMCXSXTDRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\MCXSXFNOTradesUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.DGCX Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.DGCX
                g_iDGCXRecds = g_iDGCXRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iDGCXRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\DGCXUploadLog" & Now.ToString("yyMMdd") & ".txt"

            ElseIf m_UploadType = eUploadType.IPSTA Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.IPSTA
                g_iIPSTARecds = g_iIPSTARecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iIPSTARecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\IPSTAUploadLog" & Now.ToString("yyMMdd") & ".txt"

            ElseIf m_UploadType = eUploadType.SLBM Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.SLBM
                g_iSLBMRecds = g_iSLBMRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iSLBMRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\SLBMUploadLog" & Now.ToString("yyMMdd") & ".txt"

            ElseIf m_UploadType = eUploadType.MCXOIAlert Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCX
                g_iMXCXOIAlertsRecds = g_iMXCXOIAlertsRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iMXCXOIAlertsRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\IPSTAUploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.MCXMarginAlert Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.MCX
                g_iMXCXMAAlertsRecds = g_iMXCXMAAlertsRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iMXCXMAAlertsRecds.ToString
                ' These last types build the log name from the enum name, so the MCXMarginAlert
                ' log begins MCXMarginAlertUploadLog.
                TradeReadFilePath = Application.StartupPath & "\logs\" & m_UploadType.ToString & "UploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.NseCommodity Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.NSECOMM
                g_iNseCommRecds = g_iNseCommRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iNseCommRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\" & m_UploadType.ToString & "UploadLog" & Now.ToString("yyMMdd") & ".txt"
            ElseIf m_UploadType = eUploadType.BseCommodity Then
                m_Seg = xHawkEyeStructures.Custom.ExchSegment.BSECOMM
                g_iBseCommRecds = g_iBseCommRecds + ReadnUpdateFile()
                Me.lblCount.Text = g_iBseCommRecds.ToString
                TradeReadFilePath = Application.StartupPath & "\logs\" & m_UploadType.ToString & "UploadLog" & Now.ToString("yyMMdd") & ".txt"
            End If

            ' Refresh repaints the label now, because this handler still holds the UI thread.
            Me.lblCount.Refresh()
            ' A due time and period of -1 (infinite) create the timer disarmed; the first pass is
            ' already queued above, and OnReadComplete arms the timer. OnReadComplete reaches this
            ' form through Invoke, which waits for the UI thread, so it runs only after this
            ' handler returns, when tmrTrades exists.
            tmrTrades = New System.Threading.Timer(AddressOf ReadTrades, Nothing, -1, -1)

            ' This log is created after the first pass has been queued, so TrdReadLog entries the
            ' reader raises before this point are dropped by the Nothing check in OnTrdReadLog.
            m_TrdReadLog = New ClassLibrary.clsWriteLog(TradeReadFilePath)
            Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Timer Created not enabled")
            ' Fires once after m_iTimeInterval ms, and OnReadComplete re-arms it for a fixed
            ' 900000 ms after each pass. MCX and NCDEX have no branch above, so for them this
            ' timer starts the only pass, and only when ReloadAllTrades is True.
            If gblVar.ReloadAllTrades = True Then tmrTradesAll = New System.Threading.Timer(AddressOf ReadTradesAll, Nothing, m_iTimeInterval, -1)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Gives back the menu entries after the form has closed.
    ''' </summary>
    Private Sub frmTradesImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            m_MDIMenuItem.Enabled = True
            m_MDISupportMenuItem.Enabled = True
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' If tmrTrades exists, reading is treated as active. No disposes both timers and lets the form
    ''' close; Yes cancels the close and minimizes the form, so the timer-driven passes go on. When
    ''' the MDI parent is closing, the prompt is skipped, and when tmrTrades is Nothing the form
    ''' simply closes.
    ''' </summary>
    Private Sub frmTradesImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.MdiFormClosing Then Exit Sub

            Dim iYesNo As Integer
            If tmrTrades IsNot Nothing Then

                iYesNo = MsgBox("Continue Reading Trades in Background?", CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle))

                If iYesNo = MsgBoxResult.No Then
                    DisposeTmrTrades()
                    DisposeTmrTradesAll()
                Else
                    e.Cancel = True
                    Me.WindowState = FormWindowState.Minimized
                End If

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the poll interval override and shows the pause button for the EDE client type. It
    ''' loads the file setup from the FileImport table and shows the running total held in the
    ''' global counter for the type, so a reopened form continues the count. For MCX and NCDEX it
    ''' shows scrip totals instead.
    ''' </summary>
    Private Sub frmTradesImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The Nothing check and the nonzero Conv2Int test keep the 900000 default when the
            ' setting is missing or zero.
            If Not IsNothing(g_oUserINFO.ReadValue("TimeInterval")) AndAlso Conv2Int(g_oUserINFO.ReadValue("TimeInterval")) <> 0 Then
                m_iTimeInterval = g_oUserINFO.ReadValue("TimeInterval")
            End If
            If gblVar.ClientType = "EDE" Then btnPause.Visible = True
            ColorForm(Me)
            ' SetUpXTBTag must run after UploadType has been set, since its query filters on the
            ' type name.
            SetUpXTBTag()
            If m_UploadType = xHawkEyeServer.eUploadType.NSE Then
                lblCount.Text = g_iNCRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.NSEFNO Then
                lblCount.Text = g_iNDRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.NSEFNOPro Then
                lblCount.Text = g_iNDRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.MCX Then
                lblCount.Text = g_iMXScripRecds.ToString
                lblTrades.Text = "Total Scrips"
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.NCDEX Then
                lblCount.Text = g_iDXScripRecds.ToString
                lblTrades.Text = "Total Scrips"
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.MCXTrades Then
                lblCount.Text = g_iMXRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.NCDEXTrades Then
                lblCount.Text = g_iDXRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.BSE Then
                lblCount.Text = g_iBCRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.BSEFNO Then
                lblCount.Text = g_iBFRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.BSESX Then
                lblCount.Text = g_iBXRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.ICEX Then
                lblCount.Text = g_iICEXRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.NSELSpot Then
                lblCount.Text = g_iNSRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.NCME Then
                lblCount.Text = g_iNCMERecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.MCXOrder Then
                lblCount.Text = g_iMCXOrderRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.ODINBSE Then
                lblCount.Text = g_iODINBSERecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.MCXSXCashTrades Then
                lblCount.Text = g_iMCXSXTNRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.MCXSXFNOTrades Then
                lblCount.Text = g_iMCXSXTDRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.SLBM Then
                lblCount.Text = g_iSLBMRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.MCXGU Then
                lblCount.Text = g_iMXGURecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.MCXOIAlert Then
                lblCount.Text = g_iMXCXOIAlertsRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.NseCommodity Then
                lblCount.Text = g_iNseCommRecds.ToString
            ElseIf m_UploadType = xHawkEyeServer.eUploadType.BseCommodity Then
                lblCount.Text = g_iBseCommRecds.ToString
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds the upload data from m_sFileName, shows its full path as the tooltip and its short
    ''' path as the text, and keeps the object in the Tag for the next btnOpenFile_Click.
    ''' </summary>
    Private Sub UpdateXtbTag(ByVal oUploadData As clsUploadData)
        Try
            oUploadData.Update(m_sFileName)
            Me.ToolTip1.SetToolTip(xtbFileName, oUploadData.FullPath)
            xtbFileName.Tag = oUploadData
            xtbFileName.Text = oUploadData.ShortPath
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private tasks As New System.Collections.Queue
    Public RunningThread As Integer
    Private Lock As Object = New Object
    ''' <summary>
    ''' Timer callback that runs on a thread-pool thread. It disarms tmrTrades first so that no
    ''' second tick starts while this pass runs, and only OnReadComplete arms it again.
    ''' ReadnUpdateFile then marshals itself to the UI thread.
    ''' </summary>
    Private Sub ReadTrades(ByVal state As Object)
        Try
            tmrTrades.Change(-1, -1)
            Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Timer Stopped")
            ' The 0-or-1 check stops a late tick from reading after OnStopReading has set the
            ' state to 2.
            If m_iCurrState = 0 OrElse m_iCurrState = 1 Then
                Me.OnShowStatus("Opening trade file for read...")
                'Read and update the file
                ReadnUpdateFile()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Full re-read run by tmrTradesAll, only for MCX and NCDEX. It disarms both timers so that a
    ''' normal poll cannot overlap the re-read, and it zeroes the shared lines-read counter for that
    ''' exchange before queuing the pass. Any other type falls through the Select, and the one-shot
    ''' timer stays idle until OnReadComplete re-arms it.
    ''' </summary>
    Private Sub ReadTradesAll(ByVal state As Object)
        Dim iMXLineCount As Long
        Dim iDXLineCount As Long
        Try
            Select Case m_UploadType
                Case eUploadType.MCX
                    tmrTradesAll.Change(-1, -1)
                    Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - TimerTradesAll Stopped on ReadTradesAll")
                    tmrTrades.Change(-1, -1)
                    Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Timer Stopped on ReadTradesAll")
                    g_iMXLinesRead = 0

                    If m_iCurrState = 0 OrElse m_iCurrState = 1 Then
                        iMXLineCount += ReadnUpdateFile()
                    End If
                Case eUploadType.NCDEX
                    tmrTradesAll.Change(-1, -1)
                    Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - TimerTradesAll Stopped on ReadTradesAll")
                    tmrTrades.Change(-1, -1)
                    Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Timer Stopped on ReadTradesAll")
                    g_iDXLinesRead = 0
                    If m_iCurrState = 0 OrElse m_iCurrState = 1 Then
                        iDXLineCount += ReadnUpdateFile()
                    End If
            End Select

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts one read pass and returns at once. Off the UI thread it calls itself through Invoke
    ''' and returns that result. On the UI thread it builds a new reader seeded with the count in
    ''' lblCount, hooks all eight of its events, passes it the file name, leftover text, type and
    ''' state, and queues ReadTrdFile on the thread pool. That path has no Return, so it yields 0,
    ''' as does a logged error.
    ''' </summary>
    Private Function ReadnUpdateFile() As Long
        Try
            If Me.InvokeRequired Then
                Dim d As New dgReadnUpdateFile(AddressOf ReadnUpdateFile)
                Return Me.Invoke(d)
            Else
                Dim objFileIO As New clsReadTrdFile(vbNullString, Conv2Int64(lblCount.Text))


                ' Each pass gets a new reader, so these handlers are taken off again by
                ' RemoveHandlers, from OnReadComplete or OnStopReading; the list there has to
                ' match this one event for event.
                AddHandler objFileIO.ShowStatus, AddressOf OnShowStatus
                AddHandler objFileIO.UpdLineCount, AddressOf OnUpdLineCount
                AddHandler objFileIO.SaveLastReadPosn, AddressOf OnSaveLastReadPosn
                AddHandler objFileIO.SendNewNSETrades2Client, AddressOf Me.OnSendNewNSETrades2Client
                AddHandler objFileIO.StopReading, AddressOf OnStopReading
                AddHandler objFileIO.ReadComplete, AddressOf OnReadComplete
                AddHandler objFileIO.ReadLineLog, AddressOf OnReadLineLog
                AddHandler objFileIO.TrdReadLog, AddressOf OnTrdReadLog

                objFileIO.FileName = m_sFileName
                ' Hands over the tail that the previous pass could not finish, so the new reader
                ' can join it to the next data it reads.
                objFileIO.PrevData = m_PrevData
                objFileIO.UploadType = m_UploadType
                ' The reader names MCX and NCDEX trade files MCX and NCDEX (MCXScrip is its MCX scrip file).
                If m_UploadType = eUploadType.MCXTrades Then objFileIO.UploadType = eUploadType.MCX
                If m_UploadType = eUploadType.NCDEXTrades Then objFileIO.UploadType = eUploadType.NCDEX
                ' The state goes in here and comes back through obj.CurrState in OnReadComplete.
                objFileIO.CurrState = m_iCurrState
                ' The pass runs on a pool thread so the form stays responsive; the reader's events
                ' are raised on that thread, which is why the UI handlers below marshal through
                ' Invoke.
                Threading.ThreadPool.QueueUserWorkItem(AddressOf objFileIO.ReadTrdFile)
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Disposing tmrTrades stops further polling but leaves the reference set, so FormClosing still
    ''' asks about background reading; a later Start creates a new timer.
    ''' </summary>
    Private Sub btnPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPause.Click
        Try
            If btnPause.Enabled = True Then
                tmrTrades.Dispose()
                btnPause.Enabled = False
                btnStartReading.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves status text from the reader or timer threads to lblStatus through Invoke; when already
    ''' on the UI thread it sets the label directly.
    ''' </summary>
    Private Sub OnShowStatus(ByVal sStatus As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgOnShowStatus(AddressOf OnShowStatus)
                Me.Invoke(d, New Object() {sStatus})
            Else
                lblStatus.Text = sStatus
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the reader's running line count. ReadnUpdateFile also uses this label to seed the next
    ''' reader, so the total carries over from pass to pass.
    ''' </summary>
    Private Sub OnUpdLineCount(ByVal iLblCnt As Long)
        Try
            If Me.InvokeRequired Then
                Dim d As New dgOnUpdLineCount(AddressOf OnUpdLineCount)
                Me.Invoke(d, New Object() {iLblCnt})
            Else
                lblCount.Text = iLblCnt.ToString
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Sub OnSaveLastReadPosn()

    End Sub

    ''' <summary>
    ''' Pushes each new trade row to the connected clients watching its account;
    ''' g_slClientsForSummary maps TradersAccNo to an ArrayList of integer client ids. Each row is
    ''' converted once with ConvertDT2Stru and sent to every id in its list, and rows whose account
    ''' has no entry are skipped. It runs on the reader's thread, since it does not marshal.
    ''' </summary>
    Private Sub OnSendNewNSETrades2Client(ByVal dt As DataTable, ByVal sExch As String)
        Try
            For i As Integer = 0 To dt.Rows.Count - 1
                If Not IsNothing(g_slClientsForSummary(dt.Rows(i).Item("TradersAccNo"))) Then
                    Dim oClients As ArrayList = CType(g_slClientsForSummary(dt.Rows(i).Item("TradersAccNo")), ArrayList)
                    If Not IsNothing(oClients) Then
                        Dim oSingleTrade As SingleTradeResponse = ConvertDT2Stru(dt.Rows(i), sExch)
                        For j As Integer = 0 To oClients.Count - 1
                            mdlServer.SendData2Clients(oSingleTrade, MessageCodes.MSG_USER_TRADE_BOOK, CType(oClients(j), Integer))
                        Next

                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called by the reader to end reading. Disposing the timer first and setting m_iCurrState to 2
    ''' keep a late tick from starting a pass, and with tmrTrades Nothing a close of this form skips
    ''' the background prompt in FormClosing. The window is then closed through objfrmtradesimport's
    ''' CloseTradeWindow, which marshals to the UI thread.
    ''' </summary>
    Public Sub OnStopReading(ByVal obj As clsReadTrdFile)
        Try
            DisposeTmrTrades()

            m_iCurrState = 2
            RemoveHandlers(obj)
            objfrmtradesimport.CloseTradeWindow()
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgCloseTradeWindow()
    ''' <summary>
    ''' Close wrapped in Invoke, so the reader's thread can call it.
    ''' </summary>
    Private Sub CloseTradeWindow()
        Try
            If Me.InvokeRequired Then
                Dim d As New dgCloseTradeWindow(AddressOf CloseTradeWindow)
                Me.Invoke(d)
            Else
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    Private Delegate Sub dgOnReadcomplete(ByVal obj As clsReadTrdFile, ByVal sRemData As String, ByVal iRowsRead As Integer)
    ''' <summary>
    ''' End of a pass, marshalled to the UI thread. It keeps the unread tail for the next reader,
    ''' copies back the reader's state and drops its handlers. It then arms tmrTrades for one tick
    ''' in 30 seconds, which drives the poll cycle, and re-arms tmrTradesAll for 900000 ms (15
    ''' minutes) when ReloadAllTrades is on. step_onreadcomplete records the last step reached, so
    ''' the error log shows where a failure happened.
    ''' </summary>
    Private Sub OnReadComplete(ByVal obj As clsReadTrdFile, ByVal sRemData As String, ByVal iRowsRead As Integer)
        Dim step_onreadcomplete As Integer = 0
        Try

            If Me.InvokeRequired Then
                Dim d As New dgOnReadcomplete(AddressOf OnReadComplete)
                Me.Invoke(d, New Object() {obj, sRemData, iRowsRead})
            Else
                step_onreadcomplete = 1
                m_PrevData = sRemData
                step_onreadcomplete = 2
                m_iCurrState = obj.CurrState
                step_onreadcomplete = 3
                RemoveHandlers(obj)
                step_onreadcomplete = 4
                ' One-shot with a 30000 ms due time and no period: each finished pass arms the
                ' next one, so passes do not overlap.
                tmrTrades.Change(30000, -1)
                step_onreadcomplete = 5
                If gblVar.ReloadAllTrades = True Then tmrTradesAll.Change(900000, -1)
                step_onreadcomplete = 6
                Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Timer ReEnabled on ReadComplete")
                lblStatus.Text = "Reading finished at " & Now.ToString("HH:mm:ss.fff")
                step_onreadcomplete = 7
            End If
        Catch ex As Exception
            ErrorLog(ex)
            ErrorLog("STep Executed :" & step_onreadcomplete)
        End Try
    End Sub

    ''' <summary>
    ''' Must undo exactly the AddHandler calls in ReadnUpdateFile. RemoveHandler on a handler that
    ''' is not attached does nothing, so a second call for the same reader changes nothing.
    ''' </summary>
    Private Sub RemoveHandlers(ByVal obj As clsReadTrdFile)
        Try
            RemoveHandler obj.ShowStatus, AddressOf OnShowStatus
            RemoveHandler obj.UpdLineCount, AddressOf OnUpdLineCount
            RemoveHandler obj.SaveLastReadPosn, AddressOf OnSaveLastReadPosn
            RemoveHandler obj.SendNewNSETrades2Client, AddressOf Me.OnSendNewNSETrades2Client
            RemoveHandler obj.StopReading, AddressOf OnStopReading
            RemoveHandler obj.ReadComplete, AddressOf OnReadComplete
            RemoveHandler obj.ReadLineLog, AddressOf OnReadLineLog
            RemoveHandler obj.TrdReadLog, AddressOf OnTrdReadLog
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the reader's line log entries to the daily file named when the form was created; it
    ''' is called on the reader's thread.
    ''' </summary>
    Private Sub OnReadLineLog(ByVal sLog As String)
        Try
            m_ReadLinesLog.Add(sLog)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Nothing check drops entries raised before btnStartReading_Click has created the per-type
    ''' log.
    ''' </summary>
    Private Sub OnTrdReadLog(ByVal sLog As String)
        Try
            If m_TrdReadLog IsNot Nothing Then m_TrdReadLog.Add(sLog)
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the client message from one trade row. ScripName is filled from scripID as well, and
    ''' OrderTime is converted through SecondsFrom1980. If a column is missing or a value fails to
    ''' convert, the error is logged and the partly filled structure is still returned.
    ''' </summary>
    Private Function ConvertDT2Stru(ByVal Dt As DataRow, ByVal exch As String) As SingleTradeResponse
        Dim oSingeTrade As New SingleTradeResponse
        Try

            oSingeTrade.ClientCode = Dt.Item("TradersAccNo")
            oSingeTrade.Exchange = exch
            oSingeTrade.ScripCode = Dt.Item("scripID")
            oSingeTrade.ScripName = Dt.Item("scripID")
            oSingeTrade.TradeFileData.BuySell = Dt.Item("Buysell")
            oSingeTrade.TradeFileData.Qty = Dt.Item("Tradeqty")
            oSingeTrade.TradeFileData.Rate = Dt.Item("TrdPrice")
            oSingeTrade.TradeFileData.TradeTime = SecondsFrom1980(Dt.Item("OrderTime"))
        Catch ex As Exception
            ErrorLog(ex)
        End Try


        Return oSingeTrade
    End Function

    Public Sub RetrieveLastReadPosn()

    End Sub

#End Region

#Region "Delegates"

    ''' <summary>
    ''' Each delegate has the same signature as the method it wraps, so Invoke can call that method
    ''' back on the UI thread.
    ''' </summary>
    Private Delegate Function dgReadnUpdateFile() As Long
    Private Delegate Sub dgOnShowStatus(ByVal sStatus As String)

    Private Delegate Sub dgOnUpdLineCount(ByVal iLblCnt As Long)

#End Region

#Region "Windows"

    Private Sub frmTradesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Maximized Then

            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Loads the file settings for the current type from the FileImport table (FileGroup Trades,
    ''' fileType equal to the UploadType name, in sequence order). Each row sets m_sFileName and
    ''' rebuilds the text box Tag, so with several rows the last one wins and replaces the path the
    ''' UploadType setter chose. No rows leave both as they were, and a Nothing table shows a
    ''' message.
    ''' </summary>
    Private Sub SetUpXTBTag()
        Try
            Dim oADO As New ClassLibrary.clsADO
            Dim sQry As String

            Dim oUploadData As clsUploadData

            ' The filter compares against UploadType.ToString, so the fileType values in
            ' FileImport have to equal the enum names, for example NSEFNO.
            sQry = "SELECT FileType, FileName, TableName, Description,FileType,Extensions FROM FileImport WITH (NOLOCK) " & _
                "WHERE FileGroup='Trades' and fileType='" & UploadType.ToString & "' ORDER BY sequence"

            Dim dt As DataTable = oADO.GetDataTable(sQry, g_sConnStr)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        oUploadData = New clsUploadData
                        m_sFileName = dt.Rows(i).Item("FileName").ToString
                        oUploadData.Update(m_sFileName)
                        oUploadData.TableName = dt.Rows(i).Item("TableName").ToString
                        oUploadData.Description = dt.Rows(i).Item("Description").ToString
                        ' FileGroup is filled from the FileType column, which the query selects
                        ' twice.
                        oUploadData.FileGroup = dt.Rows(i).Item("FileType").ToString
                        oUploadData.Filter = dt.Rows(i).Item("Extensions").ToString
                        UpdateXtbTag(oUploadData)

                    Next
                Else

                End If
            Else
                MsgBox("File Upload not found")
            End If

        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Disposes tmrTrades and sets it to Nothing, which FormClosing reads as reading stopped; if it
    ''' is already Nothing, the call only logs that.
    ''' </summary>
    Private Sub DisposeTmrTrades()
        Try
            If Not tmrTrades Is Nothing Then
                tmrTrades.Dispose()
                tmrTrades = Nothing
                Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Timer Disposed on Stop Reading")
            Else
                Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - Timer is nothing so not disposed on StopReading")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes tmrTradesAll and clears it, logging either outcome; if it is already Nothing, only
    ''' the log line is written.
    ''' </summary>
    Private Sub DisposeTmrTradesAll()
        Try
            If Not tmrTradesAll Is Nothing Then
                tmrTradesAll.Dispose()
                tmrTradesAll = Nothing
                Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - TimerTradesAll Disposed on Stop Reading")
            Else
                Me.OnTrdReadLog(Now.ToString("HH:mm:ss.ffff") & " - TimerTradesAll is nothing so not disposed on StopReading")
            End If
        Catch ex As Exception
            ErrorLog(ex)
        End Try
    End Sub
End Class 'frmTradesImport
