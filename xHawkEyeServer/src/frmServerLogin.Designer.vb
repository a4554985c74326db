<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServerLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents lblServerIP As System.Windows.Forms.Label
    Friend WithEvents ServerPort As System.Windows.Forms.Label
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmServerLogin))
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.lblServerIP = New System.Windows.Forms.Label
        Me.ServerPort = New System.Windows.Forms.Label
        Me.btnLogin = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.xtbLogin = New xtb.xtb(Me.components)
        Me.xtbPwd = New xtb.xtb(Me.components)
        Me.lblMessage = New System.Windows.Forms.Label
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Image = CType(resources.GetObject("LogoPictureBox.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(165, 91)
        Me.LogoPictureBox.TabIndex = 0
        Me.LogoPictureBox.TabStop = False
        '
        'lblServerIP
        '
        Me.lblServerIP.AutoSize = True
        Me.lblServerIP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServerIP.Location = New System.Drawing.Point(172, 11)
        Me.lblServerIP.Name = "lblServerIP"
        Me.lblServerIP.Size = New System.Drawing.Size(68, 13)
        Me.lblServerIP.TabIndex = 0
        Me.lblServerIP.Text = "&User name"
        Me.lblServerIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ServerPort
        '
        Me.ServerPort.AutoSize = True
        Me.ServerPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ServerPort.Location = New System.Drawing.Point(172, 35)
        Me.ServerPort.Name = "ServerPort"
        Me.ServerPort.Size = New System.Drawing.Size(61, 13)
        Me.ServerPort.TabIndex = 2
        Me.ServerPort.Text = "&Password"
        Me.ServerPort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(191, 68)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(73, 23)
        Me.btnLogin.TabIndex = 4
        Me.btnLogin.Text = "&Login"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(265, 68)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Close"
        '
        'xtbLogin
        '
        Me.xtbLogin.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.xtbLogin.AllowNegative = False
        Me.xtbLogin.AllowSpaces = True
        Me.xtbLogin.AllowSplChars = False
        Me.xtbLogin.Appearance = CType(0, System.Windows.Forms.VisualStyles.ToolBarState)
        Me.xtbLogin.AssocCtl = ""
        Me.xtbLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbLogin.BorderStyle1 = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbLogin.CaseType = xtb.xtb.eCaseType.noCaseChange
        Me.xtbLogin.DataType = xtb.xtb.eDataType.GeneralText
        Me.xtbLogin.DateMask = "dd/mm/yyyy"
        Me.xtbLogin.DecimalPlaces = CType(0, Short)
        Me.xtbLogin.DefaultText = ""
        Me.xtbLogin.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbLogin.Editable = True
        Me.xtbLogin.FieldName = ""
        Me.xtbLogin.ForeColor = System.Drawing.Color.Gray
        Me.xtbLogin.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbLogin.Location = New System.Drawing.Point(246, 7)
        Me.xtbLogin.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbLogin.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbLogin.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbLogin.MaintainState = True
        Me.xtbLogin.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbLogin.Name = "xtbLogin"
        Me.xtbLogin.Persist = False
        Me.xtbLogin.RangeMax = 0
        Me.xtbLogin.RangeMin = 0
        Me.xtbLogin.Required = False
        Me.xtbLogin.SaveData = True
        Me.xtbLogin.Size = New System.Drawing.Size(92, 21)
        Me.xtbLogin.TabIndex = 1
        Me.xtbLogin.TabOnReturnKey = True
        Me.xtbLogin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbLogin.ValidData = True
        Me.xtbLogin.ValidKeys = ""
        Me.xtbLogin.ValidKeysData = Nothing
        '
        'xtbPwd
        '
        Me.xtbPwd.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.xtbPwd.AllowNegative = False
        Me.xtbPwd.AllowSpaces = True
        Me.xtbPwd.AllowSplChars = False
        Me.xtbPwd.Appearance = CType(0, System.Windows.Forms.VisualStyles.ToolBarState)
        Me.xtbPwd.AssocCtl = ""
        Me.xtbPwd.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPwd.BorderStyle1 = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbPwd.CaseType = xtb.xtb.eCaseType.noCaseChange
        Me.xtbPwd.DataType = xtb.xtb.eDataType.GeneralText
        Me.xtbPwd.DateMask = "dd/mm/yyyy"
        Me.xtbPwd.DecimalPlaces = CType(0, Short)
        Me.xtbPwd.DefaultText = ""
        Me.xtbPwd.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPwd.Editable = True
        Me.xtbPwd.FieldName = ""
        Me.xtbPwd.ForeColor = System.Drawing.Color.Gray
        Me.xtbPwd.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPwd.Location = New System.Drawing.Point(246, 35)
        Me.xtbPwd.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPwd.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPwd.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPwd.MaintainState = True
        Me.xtbPwd.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPwd.Name = "xtbPwd"
        Me.xtbPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbPwd.Persist = False
        Me.xtbPwd.RangeMax = 0
        Me.xtbPwd.RangeMin = 0
        Me.xtbPwd.Required = False
        Me.xtbPwd.SaveData = True
        Me.xtbPwd.Size = New System.Drawing.Size(92, 21)
        Me.xtbPwd.TabIndex = 3
        Me.xtbPwd.TabOnReturnKey = True
        Me.xtbPwd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbPwd.ValidData = True
        Me.xtbPwd.ValidKeys = ""
        Me.xtbPwd.ValidKeysData = Nothing
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(4, 96)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(334, 18)
        Me.lblMessage.TabIndex = 6
        Me.lblMessage.Text = "&User name"
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblMessage.Visible = False
        '
        'frmServerLogin
        '
        Me.AcceptButton = Me.btnLogin
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(342, 116)
        Me.Controls.Add(Me.xtbPwd)
        Me.Controls.Add(Me.xtbLogin)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.ServerPort)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblServerIP)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmServerLogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "xHawkEye Server Login"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents xtbLogin As xtb.xtb
    Friend WithEvents xtbPwd As xtb.xtb
    Friend WithEvents lblMessage As System.Windows.Forms.Label
End Class
