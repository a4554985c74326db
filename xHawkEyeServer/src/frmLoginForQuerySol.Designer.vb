<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoginForQuerySol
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
        Me.LblEnterPswd = New System.Windows.Forms.Label()
        Me.btnClick = New System.Windows.Forms.Button()
        Me.xtbPswd = New xtb.xtb(Me.components)
        Me.SuspendLayout()
        '
        'LblEnterPswd
        '
        Me.LblEnterPswd.AutoSize = True
        Me.LblEnterPswd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblEnterPswd.Location = New System.Drawing.Point(12, 21)
        Me.LblEnterPswd.Name = "LblEnterPswd"
        Me.LblEnterPswd.Size = New System.Drawing.Size(81, 13)
        Me.LblEnterPswd.TabIndex = 0
        Me.LblEnterPswd.Text = "Enter Password"
        '
        'btnClick
        '
        Me.btnClick.Location = New System.Drawing.Point(239, 14)
        Me.btnClick.Name = "btnClick"
        Me.btnClick.Size = New System.Drawing.Size(59, 23)
        Me.btnClick.TabIndex = 2
        Me.btnClick.Text = "Click"
        Me.btnClick.UseVisualStyleBackColor = True
        '
        'xtbPswd
        '
        Me.xtbPswd.Alignment = xtb.xtb.eAlignment.eLeft
        Me.xtbPswd.AllowNegative = False
        Me.xtbPswd.AllowSpaces = True
        Me.xtbPswd.AllowSplChars = False
        Me.xtbPswd.Appearance = xtb.xtb.eAppearance.Regular
        Me.xtbPswd.AssocCtl = ""
        Me.xtbPswd.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPswd.BorderStyle1 = xtb.xtb.eBorderStyle.Solid
        Me.xtbPswd.CaseType = xtb.xtb.eCaseType.Any
        Me.xtbPswd.DataType = xtb.xtb.eDataType.ALPHANUMERIC
        Me.xtbPswd.DateMask = "dd/mm/yyyy"
        Me.xtbPswd.DecimalPlaces = CType(2, Short)
        Me.xtbPswd.DefaultText = ""
        Me.xtbPswd.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPswd.Editable = True
        Me.xtbPswd.FieldName = ""
        Me.xtbPswd.ForeColor = System.Drawing.Color.Gray
        Me.xtbPswd.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPswd.Location = New System.Drawing.Point(112, 18)
        Me.xtbPswd.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPswd.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPswd.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPswd.MaintainState = True
        Me.xtbPswd.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPswd.Name = "xtbPswd"
        Me.xtbPswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbPswd.Persist = False
        Me.xtbPswd.RangeMax = 0R
        Me.xtbPswd.RangeMin = 0R
        Me.xtbPswd.Required = False
        Me.xtbPswd.SaveData = True
        Me.xtbPswd.Size = New System.Drawing.Size(112, 20)
        Me.xtbPswd.TabIndex = 3
        Me.xtbPswd.TabOnReturnKey = True
        Me.xtbPswd.ValidData = True
        Me.xtbPswd.ValidKeys = ""
        Me.xtbPswd.ValidKeysData = Nothing
        '
        'frmLoginForQuerySol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(324, 60)
        Me.Controls.Add(Me.xtbPswd)
        Me.Controls.Add(Me.btnClick)
        Me.Controls.Add(Me.LblEnterPswd)
        Me.Name = "frmLoginForQuerySol"
        Me.Text = "Query Solution Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblEnterPswd As System.Windows.Forms.Label
    Friend WithEvents btnClick As System.Windows.Forms.Button
    Friend WithEvents xtbPswd As xtb.xtb
End Class
