<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogoutClient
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
        Me.components = New System.ComponentModel.Container
        Me.btnClick = New System.Windows.Forms.Button
        Me.xtbPassword = New xtb.xtb(Me.components)
        Me.lblpwd = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnClick
        '
        Me.btnClick.Location = New System.Drawing.Point(206, 10)
        Me.btnClick.Name = "btnClick"
        Me.btnClick.Size = New System.Drawing.Size(64, 23)
        Me.btnClick.TabIndex = 0
        Me.btnClick.Text = "Click"
        Me.btnClick.UseVisualStyleBackColor = True
        '
        'xtbPassword
        '
        Me.xtbPassword.Alignment = xtb.xtb.eAligntype.Left
        Me.xtbPassword.AllowNegative = False
        Me.xtbPassword.AllowSpaces = True
        Me.xtbPassword.AllowSplChars = False
        Me.xtbPassword.Appearance = xtb.xtb.eAppearance.Flat
        Me.xtbPassword.AssocCtl = ""
        Me.xtbPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPassword.BorderStyle1 = xtb.xtb.eBorderStyle.BorderThin
        Me.xtbPassword.CaseType = xtb.xtb.eCaseType.None
        Me.xtbPassword.DataType = xtb.xtb.eDataType.None
        Me.xtbPassword.DateMask = "dd/mm/yyyy"
        Me.xtbPassword.DecimalPlaces = CType(2, Short)
        Me.xtbPassword.DefaultText = ""
        Me.xtbPassword.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPassword.Editable = True
        Me.xtbPassword.FieldName = ""
        Me.xtbPassword.ForeColor = System.Drawing.Color.Gray
        Me.xtbPassword.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPassword.Location = New System.Drawing.Point(100, 12)
        Me.xtbPassword.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPassword.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPassword.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPassword.MaintainState = True
        Me.xtbPassword.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPassword.Name = "xtbPassword"
        Me.xtbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbPassword.Persist = False
        Me.xtbPassword.RangeMax = 0
        Me.xtbPassword.RangeMin = 0
        Me.xtbPassword.Required = False
        Me.xtbPassword.SaveData = True
        Me.xtbPassword.Size = New System.Drawing.Size(100, 21)
        Me.xtbPassword.TabIndex = 1
        Me.xtbPassword.TabOnReturnKey = True
        Me.xtbPassword.ValidData = True
        Me.xtbPassword.ValidKeys = ""
        Me.xtbPassword.ValidKeysData = Nothing
        '
        'lblpwd
        '
        Me.lblpwd.AutoSize = True
        Me.lblpwd.Location = New System.Drawing.Point(12, 15)
        Me.lblpwd.Name = "lblpwd"
        Me.lblpwd.Size = New System.Drawing.Size(82, 13)
        Me.lblpwd.TabIndex = 2
        Me.lblpwd.Text = "Enter Password"
        '
        'frmLogoutClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(290, 42)
        Me.Controls.Add(Me.lblpwd)
        Me.Controls.Add(Me.xtbPassword)
        Me.Controls.Add(Me.btnClick)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmLogoutClient"
        Me.Text = "Logout Client"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClick As System.Windows.Forms.Button
    Friend WithEvents xtbPassword As xtb.xtb
    Friend WithEvents lblpwd As System.Windows.Forms.Label
End Class
