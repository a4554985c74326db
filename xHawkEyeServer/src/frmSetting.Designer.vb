<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetting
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAppName = New System.Windows.Forms.Label()
        Me.txtAppName = New System.Windows.Forms.TextBox()
        Me.lblClientType = New System.Windows.Forms.Label()
        Me.txtClientType = New System.Windows.Forms.TextBox()
        Me.lblServerType = New System.Windows.Forms.Label()
        Me.txtServerType = New System.Windows.Forms.TextBox()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.txtMsg = New System.Windows.Forms.TextBox()
        Me.chkRemoveHdr = New System.Windows.Forms.CheckBox()
        Me.chkSendAlerts2Clients = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblAppName
        '
        Me.lblAppName.Location = New System.Drawing.Point(12, 15)
        Me.lblAppName.Name = "lblAppName"
        Me.lblAppName.AutoSize = True
        Me.lblAppName.Text = "Application Name"
        '
        'txtAppName
        '
        Me.txtAppName.Location = New System.Drawing.Point(130, 12)
        Me.txtAppName.Name = "txtAppName"
        Me.txtAppName.Size = New System.Drawing.Size(200, 20)
        Me.txtAppName.TabIndex = 1
        '
        'lblClientType
        '
        Me.lblClientType.Location = New System.Drawing.Point(12, 41)
        Me.lblClientType.Name = "lblClientType"
        Me.lblClientType.AutoSize = True
        Me.lblClientType.Text = "Client Type"
        '
        'txtClientType
        '
        Me.txtClientType.Location = New System.Drawing.Point(130, 38)
        Me.txtClientType.Name = "txtClientType"
        Me.txtClientType.Size = New System.Drawing.Size(200, 20)
        Me.txtClientType.TabIndex = 3
        '
        'lblServerType
        '
        Me.lblServerType.Location = New System.Drawing.Point(12, 67)
        Me.lblServerType.Name = "lblServerType"
        Me.lblServerType.AutoSize = True
        Me.lblServerType.Text = "Server Type"
        '
        'txtServerType
        '
        Me.txtServerType.Location = New System.Drawing.Point(130, 64)
        Me.txtServerType.Name = "txtServerType"
        Me.txtServerType.Size = New System.Drawing.Size(200, 20)
        Me.txtServerType.TabIndex = 5
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(12, 93)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Text = "Version Message"
        '
        'txtMsg
        '
        Me.txtMsg.Location = New System.Drawing.Point(130, 90)
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.Size = New System.Drawing.Size(200, 20)
        Me.txtMsg.TabIndex = 7
        '
        'chkRemoveHdr
        '
        Me.chkRemoveHdr.Location = New System.Drawing.Point(130, 116)
        Me.chkRemoveHdr.Name = "chkRemoveHdr"
        Me.chkRemoveHdr.Size = New System.Drawing.Size(200, 23)
        Me.chkRemoveHdr.Text = "Remove Header"
        Me.chkRemoveHdr.TabIndex = 8
        '
        'chkSendAlerts2Clients
        '
        Me.chkSendAlerts2Clients.Location = New System.Drawing.Point(130, 142)
        Me.chkSendAlerts2Clients.Name = "chkSendAlerts2Clients"
        Me.chkSendAlerts2Clients.Size = New System.Drawing.Size(200, 23)
        Me.chkSendAlerts2Clients.Text = "Send Alerts To Clients"
        Me.chkSendAlerts2Clients.TabIndex = 9
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(174, 172)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.Text = "&Save"
        Me.btnSave.TabIndex = 10
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(255, 172)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.Text = "&Close"
        Me.btnClose.TabIndex = 11
        '
        'frmSetting
        '
        Me.ClientSize = New System.Drawing.Size(345, 207)
        Me.Controls.Add(Me.lblAppName)
        Me.Controls.Add(Me.txtAppName)
        Me.Controls.Add(Me.lblClientType)
        Me.Controls.Add(Me.txtClientType)
        Me.Controls.Add(Me.lblServerType)
        Me.Controls.Add(Me.txtServerType)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.txtMsg)
        Me.Controls.Add(Me.chkRemoveHdr)
        Me.Controls.Add(Me.chkSendAlerts2Clients)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmSetting"
        Me.Text = "Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lblAppName As System.Windows.Forms.Label
    Friend WithEvents txtAppName As System.Windows.Forms.TextBox
    Friend WithEvents lblClientType As System.Windows.Forms.Label
    Friend WithEvents txtClientType As System.Windows.Forms.TextBox
    Friend WithEvents lblServerType As System.Windows.Forms.Label
    Friend WithEvents txtServerType As System.Windows.Forms.TextBox
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents txtMsg As System.Windows.Forms.TextBox
    Friend WithEvents chkRemoveHdr As System.Windows.Forms.CheckBox
    Friend WithEvents chkSendAlerts2Clients As System.Windows.Forms.CheckBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
