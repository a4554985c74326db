<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmxHawkEyeServer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmxHawkEyeServer))
        Me.lblPort = New System.Windows.Forms.Label()
        Me.btnStartListen = New System.Windows.Forms.Button()
        Me.btnStopListen = New System.Windows.Forms.Button()
        Me.xtbPort = New xtb.xtb(Me.components)
        Me.lblClientCount = New System.Windows.Forms.Label()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.xtbMessages = New xtb.xtb(Me.components)
        Me.c1fgLoginDetails = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmnuClntRealTime = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSaveExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSaveCSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuSaveNotepad = New System.Windows.Forms.ToolStripMenuItem()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.pctUp = New System.Windows.Forms.PictureBox()
        Me.pctDown = New System.Windows.Forms.PictureBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbPgMainServer = New System.Windows.Forms.TabPage()
        Me.chkAllowEXEUpdate = New System.Windows.Forms.CheckBox()
        Me.tbPgSetting = New System.Windows.Forms.TabPage()
        Me.grpBoxAlertPreferences = New System.Windows.Forms.GroupBox()
        Me.btnAlertSave = New System.Windows.Forms.Button()
        Me.cfgAlertPref = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkSendClientReport = New System.Windows.Forms.CheckBox()
        Me.grpNotifierPref = New System.Windows.Forms.GroupBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.cfgNotifierPref = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkAutoSendNewTrades = New System.Windows.Forms.CheckBox()
        Me.chkSendRiskyClientsComm = New System.Windows.Forms.CheckBox()
        Me.chkSendRiskyClients = New System.Windows.Forms.CheckBox()
        Me.TimeTosendMsg = New System.Windows.Forms.Timer(Me.components)
        Me.TimeForSys = New System.Windows.Forms.Timer(Me.components)
        Me.chkSendAlerts2Clients = New System.Windows.Forms.CheckBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.c1fgLoginDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuClntRealTime.SuspendLayout()
        CType(Me.pctUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tbPgMainServer.SuspendLayout()
        Me.tbPgSetting.SuspendLayout()
        Me.grpBoxAlertPreferences.SuspendLayout()
        CType(Me.cfgAlertPref, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpNotifierPref.SuspendLayout()
        CType(Me.cfgNotifierPref, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblPort
        '
        resources.ApplyResources(Me.lblPort, "lblPort")
        Me.lblPort.Name = "lblPort"
        '
        'btnStartListen
        '
        resources.ApplyResources(Me.btnStartListen, "btnStartListen")
        Me.btnStartListen.Name = "btnStartListen"
        Me.btnStartListen.UseVisualStyleBackColor = True
        '
        'btnStopListen
        '
        resources.ApplyResources(Me.btnStopListen, "btnStopListen")
        Me.btnStopListen.Name = "btnStopListen"
        Me.btnStopListen.UseVisualStyleBackColor = True
        '
        'xtbPort
        '
        Me.xtbPort.Alignment = 0
        Me.xtbPort.AllowDefaultDate = True
        Me.xtbPort.AllowNegative = False
        Me.xtbPort.AllowSpaces = True
        Me.xtbPort.AllowSplChars = False
        Me.xtbPort.Appearance = 0
        Me.xtbPort.AssocCtl = ""
        Me.xtbPort.AutoCorrectDates = True
        Me.xtbPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPort.BorderStyle1 = 1
        Me.xtbPort.CaseType = xtb.xtb.eCaseType.eNoCase
        Me.xtbPort.DataType = xtb.xtb.eDataType.eInteger
        Me.xtbPort.DateMask = "dd/mm/yyyy"
        Me.xtbPort.DecimalPlaces = CType(0, Short)
        Me.xtbPort.DefaultText = ""
        Me.xtbPort.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPort.Editable = True
        Me.xtbPort.FieldName = ""
        Me.xtbPort.ForeColor = System.Drawing.Color.Black
        Me.xtbPort.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPort.InlineLabel = ""
        resources.ApplyResources(Me.xtbPort, "xtbPort")
        Me.xtbPort.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPort.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPort.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPort.MaintainState = True
        Me.xtbPort.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPort.Name = "xtbPort"
        Me.xtbPort.Persist = False
        Me.xtbPort.RangeMax = 0R
        Me.xtbPort.RangeMin = 0R
        Me.xtbPort.Required = False
        Me.xtbPort.SaveData = True
        Me.xtbPort.TabOnReturnKey = True
        Me.xtbPort.ValidData = True
        Me.xtbPort.ValidKeys = ""
        Me.xtbPort.ValidKeysData = Nothing
        '
        'lblClientCount
        '
        resources.ApplyResources(Me.lblClientCount, "lblClientCount")
        Me.lblClientCount.ForeColor = System.Drawing.Color.Red
        Me.lblClientCount.Name = "lblClientCount"
        '
        'cmbStatus
        '
        resources.ApplyResources(Me.cmbStatus, "cmbStatus")
        Me.cmbStatus.Name = "cmbStatus"
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.xtbMessages)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.c1fgLoginDetails)
        '
        'xtbMessages
        '
        Me.xtbMessages.Alignment = 0
        Me.xtbMessages.AllowDefaultDate = True
        Me.xtbMessages.AllowNegative = False
        Me.xtbMessages.AllowSpaces = True
        Me.xtbMessages.AllowSplChars = False
        Me.xtbMessages.Appearance = 0
        Me.xtbMessages.AssocCtl = ""
        Me.xtbMessages.AutoCorrectDates = True
        Me.xtbMessages.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbMessages.BorderStyle1 = 1
        Me.xtbMessages.CaseType = xtb.xtb.eCaseType.eNoCase
        Me.xtbMessages.DataType = xtb.xtb.eDataType.eString
        Me.xtbMessages.DateMask = "dd/mm/yyyy"
        Me.xtbMessages.DecimalPlaces = CType(2, Short)
        Me.xtbMessages.DefaultText = ""
        Me.xtbMessages.DisabledColor = System.Drawing.Color.White
        resources.ApplyResources(Me.xtbMessages, "xtbMessages")
        Me.xtbMessages.Editable = False
        Me.xtbMessages.FieldName = ""
        Me.xtbMessages.ForeColor = System.Drawing.Color.Gray
        Me.xtbMessages.GotFocusColor = System.Drawing.Color.Black
        Me.xtbMessages.InlineLabel = ""
        Me.xtbMessages.LockedColor = System.Drawing.Color.Empty
        Me.xtbMessages.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMessages.LostFocusColor = System.Drawing.Color.Black
        Me.xtbMessages.MaintainState = True
        Me.xtbMessages.MustFillColor = System.Drawing.Color.Black
        Me.xtbMessages.Name = "xtbMessages"
        Me.xtbMessages.Persist = False
        Me.xtbMessages.RangeMax = 0R
        Me.xtbMessages.RangeMin = 0R
        Me.xtbMessages.ReadOnly = True
        Me.xtbMessages.Required = True
        Me.xtbMessages.SaveData = True
        Me.xtbMessages.TabOnReturnKey = True
        Me.xtbMessages.ValidData = False
        Me.xtbMessages.ValidKeys = ""
        Me.xtbMessages.ValidKeysData = Nothing
        '
        'c1fgLoginDetails
        '
        Me.c1fgLoginDetails.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.ColumnsUniform
        Me.c1fgLoginDetails.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.c1fgLoginDetails, "c1fgLoginDetails")
        Me.c1fgLoginDetails.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.c1fgLoginDetails.ForeColor = System.Drawing.SystemColors.Window
        Me.c1fgLoginDetails.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.c1fgLoginDetails.Name = "c1fgLoginDetails"
        Me.c1fgLoginDetails.Rows.Count = 2
        Me.c1fgLoginDetails.Rows.DefaultSize = 18
        Me.c1fgLoginDetails.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgLoginDetails.Styles"))
        Me.c1fgLoginDetails.TabStop = False
        '
        'cmnuClntRealTime
        '
        Me.cmnuClntRealTime.BackColor = System.Drawing.Color.White
        Me.cmnuClntRealTime.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem})
        Me.cmnuClntRealTime.Name = "cmnuClntRealTime"
        resources.ApplyResources(Me.cmnuClntRealTime, "cmnuClntRealTime")
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuSaveExcel, Me.cmnuSaveCSV, Me.cmnuSaveNotepad})
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        resources.ApplyResources(Me.SaveAsToolStripMenuItem, "SaveAsToolStripMenuItem")
        '
        'cmnuSaveExcel
        '
        Me.cmnuSaveExcel.Name = "cmnuSaveExcel"
        resources.ApplyResources(Me.cmnuSaveExcel, "cmnuSaveExcel")
        '
        'cmnuSaveCSV
        '
        Me.cmnuSaveCSV.Name = "cmnuSaveCSV"
        resources.ApplyResources(Me.cmnuSaveCSV, "cmnuSaveCSV")
        '
        'cmnuSaveNotepad
        '
        Me.cmnuSaveNotepad.Name = "cmnuSaveNotepad"
        resources.ApplyResources(Me.cmnuSaveNotepad, "cmnuSaveNotepad")
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'pctUp
        '
        resources.ApplyResources(Me.pctUp, "pctUp")
        Me.pctUp.Image = My.Resources.Resources._1103
        Me.pctUp.Name = "pctUp"
        Me.pctUp.TabStop = False
        '
        'pctDown
        '
        resources.ApplyResources(Me.pctDown, "pctDown")
        Me.pctDown.Image = My.Resources.Resources.delete
        Me.pctDown.Name = "pctDown"
        Me.pctDown.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tbPgMainServer)
        Me.TabControl1.Controls.Add(Me.tbPgSetting)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'tbPgMainServer
        '
        Me.tbPgMainServer.Controls.Add(Me.chkAllowEXEUpdate)
        Me.tbPgMainServer.Controls.Add(Me.btnStopListen)
        Me.tbPgMainServer.Controls.Add(Me.btnStartListen)
        Me.tbPgMainServer.Controls.Add(Me.SplitContainer1)
        Me.tbPgMainServer.Controls.Add(Me.pctDown)
        Me.tbPgMainServer.Controls.Add(Me.Button1)
        Me.tbPgMainServer.Controls.Add(Me.lblPort)
        Me.tbPgMainServer.Controls.Add(Me.pctUp)
        Me.tbPgMainServer.Controls.Add(Me.lblClientCount)
        Me.tbPgMainServer.Controls.Add(Me.xtbPort)
        resources.ApplyResources(Me.tbPgMainServer, "tbPgMainServer")
        Me.tbPgMainServer.Name = "tbPgMainServer"
        Me.tbPgMainServer.UseVisualStyleBackColor = True
        '
        'chkAllowEXEUpdate
        '
        resources.ApplyResources(Me.chkAllowEXEUpdate, "chkAllowEXEUpdate")
        Me.chkAllowEXEUpdate.Name = "chkAllowEXEUpdate"
        Me.chkAllowEXEUpdate.UseVisualStyleBackColor = True
        '
        'tbPgSetting
        '
        Me.tbPgSetting.Controls.Add(Me.chkSendAlerts2Clients)
        Me.tbPgSetting.Controls.Add(Me.grpBoxAlertPreferences)
        Me.tbPgSetting.Controls.Add(Me.chkSendClientReport)
        Me.tbPgSetting.Controls.Add(Me.grpNotifierPref)
        Me.tbPgSetting.Controls.Add(Me.chkAutoSendNewTrades)
        Me.tbPgSetting.Controls.Add(Me.chkSendRiskyClientsComm)
        Me.tbPgSetting.Controls.Add(Me.chkSendRiskyClients)
        resources.ApplyResources(Me.tbPgSetting, "tbPgSetting")
        Me.tbPgSetting.Name = "tbPgSetting"
        Me.tbPgSetting.UseVisualStyleBackColor = True
        '
        'grpBoxAlertPreferences
        '
        Me.grpBoxAlertPreferences.Controls.Add(Me.btnAlertSave)
        Me.grpBoxAlertPreferences.Controls.Add(Me.cfgAlertPref)
        resources.ApplyResources(Me.grpBoxAlertPreferences, "grpBoxAlertPreferences")
        Me.grpBoxAlertPreferences.Name = "grpBoxAlertPreferences"
        Me.grpBoxAlertPreferences.TabStop = False
        '
        'btnAlertSave
        '
        resources.ApplyResources(Me.btnAlertSave, "btnAlertSave")
        Me.btnAlertSave.Name = "btnAlertSave"
        Me.btnAlertSave.UseVisualStyleBackColor = True
        '
        'cfgAlertPref
        '
        resources.ApplyResources(Me.cfgAlertPref, "cfgAlertPref")
        Me.cfgAlertPref.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop
        Me.cfgAlertPref.AutoSearchDelay = 2.0R
        Me.cfgAlertPref.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgAlertPref.ForeColor = System.Drawing.Color.Black
        Me.cfgAlertPref.Name = "cfgAlertPref"
        Me.cfgAlertPref.Rows.Count = 2
        Me.cfgAlertPref.Rows.DefaultSize = 18
        Me.cfgAlertPref.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.CellRange
        Me.cfgAlertPref.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
        Me.cfgAlertPref.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgAlertPref.Styles"))
        Me.cfgAlertPref.TabStop = False
        '
        'chkSendClientReport
        '
        resources.ApplyResources(Me.chkSendClientReport, "chkSendClientReport")
        Me.chkSendClientReport.Name = "chkSendClientReport"
        Me.chkSendClientReport.UseVisualStyleBackColor = True
        '
        'grpNotifierPref
        '
        Me.grpNotifierPref.Controls.Add(Me.btnSave)
        Me.grpNotifierPref.Controls.Add(Me.cfgNotifierPref)
        resources.ApplyResources(Me.grpNotifierPref, "grpNotifierPref")
        Me.grpNotifierPref.Name = "grpNotifierPref"
        Me.grpNotifierPref.TabStop = False
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cfgNotifierPref
        '
        resources.ApplyResources(Me.cfgNotifierPref, "cfgNotifierPref")
        Me.cfgNotifierPref.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop
        Me.cfgNotifierPref.AutoSearchDelay = 2.0R
        Me.cfgNotifierPref.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgNotifierPref.ForeColor = System.Drawing.Color.Black
        Me.cfgNotifierPref.Name = "cfgNotifierPref"
        Me.cfgNotifierPref.Rows.Count = 2
        Me.cfgNotifierPref.Rows.DefaultSize = 18
        Me.cfgNotifierPref.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.CellRange
        Me.cfgNotifierPref.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
        Me.cfgNotifierPref.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgNotifierPref.Styles"))
        Me.cfgNotifierPref.TabStop = False
        '
        'chkAutoSendNewTrades
        '
        resources.ApplyResources(Me.chkAutoSendNewTrades, "chkAutoSendNewTrades")
        Me.chkAutoSendNewTrades.Name = "chkAutoSendNewTrades"
        Me.chkAutoSendNewTrades.UseVisualStyleBackColor = True
        '
        'chkSendRiskyClientsComm
        '
        resources.ApplyResources(Me.chkSendRiskyClientsComm, "chkSendRiskyClientsComm")
        Me.chkSendRiskyClientsComm.Name = "chkSendRiskyClientsComm"
        Me.chkSendRiskyClientsComm.UseVisualStyleBackColor = True
        '
        'chkSendRiskyClients
        '
        resources.ApplyResources(Me.chkSendRiskyClients, "chkSendRiskyClients")
        Me.chkSendRiskyClients.Checked = True
        Me.chkSendRiskyClients.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSendRiskyClients.Name = "chkSendRiskyClients"
        Me.chkSendRiskyClients.UseVisualStyleBackColor = True
        '
        'TimeTosendMsg
        '
        Me.TimeTosendMsg.Enabled = True
        Me.TimeTosendMsg.Interval = 60000
        '
        'TimeForSys
        '
        Me.TimeForSys.Enabled = True
        Me.TimeForSys.Interval = 900000
        '
        'chkSendAlerts2Clients
        '
        resources.ApplyResources(Me.chkSendAlerts2Clients, "chkSendAlerts2Clients")
        Me.chkSendAlerts2Clients.Name = "chkSendAlerts2Clients"
        Me.chkSendAlerts2Clients.UseVisualStyleBackColor = True
        '
        'frmxHawkEyeServer
        '
        Me.AcceptButton = Me.btnStartListen
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.Controls.Add(Me.TabControl1)
        Me.KeyPreview = True
        Me.Name = "frmxHawkEyeServer"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.c1fgLoginDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuClntRealTime.ResumeLayout(False)
        CType(Me.pctUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tbPgMainServer.ResumeLayout(False)
        Me.tbPgMainServer.PerformLayout()
        Me.tbPgSetting.ResumeLayout(False)
        Me.tbPgSetting.PerformLayout()
        Me.grpBoxAlertPreferences.ResumeLayout(False)
        CType(Me.cfgAlertPref, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpNotifierPref.ResumeLayout(False)
        CType(Me.cfgNotifierPref, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents btnStartListen As System.Windows.Forms.Button
    Friend WithEvents btnStopListen As System.Windows.Forms.Button
    Friend WithEvents xtbPort As xtb.xtb
    Friend WithEvents lblClientCount As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents xtbMessages As xtb.xtb
    Friend WithEvents cmnuClntRealTime As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuSaveExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuSaveCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pctUp As System.Windows.Forms.PictureBox
    Friend WithEvents pctDown As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents c1fgLoginDetails As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbPgMainServer As System.Windows.Forms.TabPage
    Friend WithEvents tbPgSetting As System.Windows.Forms.TabPage
    Friend WithEvents chkSendRiskyClients As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoSendNewTrades As System.Windows.Forms.CheckBox
    Friend WithEvents grpNotifierPref As System.Windows.Forms.GroupBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cfgNotifierPref As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents cmnuSaveNotepad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkAllowEXEUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkSendRiskyClientsComm As System.Windows.Forms.CheckBox
    Friend WithEvents chkSendClientReport As System.Windows.Forms.CheckBox
    Friend WithEvents TimeTosendMsg As System.Windows.Forms.Timer
    Friend WithEvents grpBoxAlertPreferences As System.Windows.Forms.GroupBox
    Friend WithEvents btnAlertSave As System.Windows.Forms.Button
    Friend WithEvents cfgAlertPref As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents TimeForSys As System.Windows.Forms.Timer
    Friend WithEvents chkSendAlerts2Clients As System.Windows.Forms.CheckBox
End Class
