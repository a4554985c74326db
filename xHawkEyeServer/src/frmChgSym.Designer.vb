<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChgSym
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChgSym))
        Me.lblMsg = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSeg = New System.Windows.Forms.Label
        Me.lblOldSymbol = New System.Windows.Forms.Label
        Me.lblNewSymbol = New System.Windows.Forms.Label
        Me.xtbOldSymbol = New xtb.xtb(Me.components)
        Me.xtbNewSymbol = New xtb.xtb(Me.components)
        Me.pnlchgSymb = New System.Windows.Forms.Panel
        Me.ccbSeg = New CheckComboBoxTest.CheckedComboBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.btnChgSym = New System.Windows.Forms.Button
        Me.cfgRiskAlert = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnlchgSymb.SuspendLayout()
        CType(Me.cfgRiskAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(5, 118)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(253, 17)
        Me.lblMsg.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label1"
        '
        'lblSeg
        '
        Me.lblSeg.AutoSize = True
        Me.lblSeg.Location = New System.Drawing.Point(24, 64)
        Me.lblSeg.Name = "lblSeg"
        Me.lblSeg.Size = New System.Drawing.Size(49, 13)
        Me.lblSeg.TabIndex = 1
        Me.lblSeg.Text = "Segment"
        '
        'lblOldSymbol
        '
        Me.lblOldSymbol.AutoSize = True
        Me.lblOldSymbol.Location = New System.Drawing.Point(24, 12)
        Me.lblOldSymbol.Name = "lblOldSymbol"
        Me.lblOldSymbol.Size = New System.Drawing.Size(60, 13)
        Me.lblOldSymbol.TabIndex = 1
        Me.lblOldSymbol.Text = "Old Symbol"
        '
        'lblNewSymbol
        '
        Me.lblNewSymbol.AutoSize = True
        Me.lblNewSymbol.Location = New System.Drawing.Point(24, 38)
        Me.lblNewSymbol.Name = "lblNewSymbol"
        Me.lblNewSymbol.Size = New System.Drawing.Size(65, 13)
        Me.lblNewSymbol.TabIndex = 1
        Me.lblNewSymbol.Text = "New Symbol"
        '
        'xtbOldSymbol
        '
        Me.xtbOldSymbol.Alignment = 0
        Me.xtbOldSymbol.AllowNegative = False
        Me.xtbOldSymbol.AllowSpaces = True
        Me.xtbOldSymbol.AllowSplChars = False
        Me.xtbOldSymbol.Appearance = 0
        Me.xtbOldSymbol.AssocCtl = ""
        Me.xtbOldSymbol.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbOldSymbol.BorderStyle1 = 1
        Me.xtbOldSymbol.CaseType = xtb.xtb.eCaseType.UpperCase
        Me.xtbOldSymbol.DataType = xtb.xtb.eDataType.Str
        Me.xtbOldSymbol.DateMask = "dd/mm/yyyy"
        Me.xtbOldSymbol.DecimalPlaces = CType(0, Short)
        Me.xtbOldSymbol.DefaultText = ""
        Me.xtbOldSymbol.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbOldSymbol.Editable = True
        Me.xtbOldSymbol.FieldName = ""
        Me.xtbOldSymbol.ForeColor = System.Drawing.Color.Gray
        Me.xtbOldSymbol.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbOldSymbol.Location = New System.Drawing.Point(102, 9)
        Me.xtbOldSymbol.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbOldSymbol.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbOldSymbol.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbOldSymbol.MaintainState = True
        Me.xtbOldSymbol.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbOldSymbol.Name = "xtbOldSymbol"
        Me.xtbOldSymbol.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbOldSymbol.Persist = False
        Me.xtbOldSymbol.RangeMax = 0
        Me.xtbOldSymbol.RangeMin = 0
        Me.xtbOldSymbol.Required = True
        Me.xtbOldSymbol.SaveData = True
        Me.xtbOldSymbol.Size = New System.Drawing.Size(151, 21)
        Me.xtbOldSymbol.TabIndex = 2
        Me.xtbOldSymbol.TabOnReturnKey = True
        Me.xtbOldSymbol.ValidData = True
        Me.xtbOldSymbol.ValidKeys = ""
        Me.xtbOldSymbol.ValidKeysData = Nothing
        '
        'xtbNewSymbol
        '
        Me.xtbNewSymbol.Alignment = 0
        Me.xtbNewSymbol.AllowNegative = False
        Me.xtbNewSymbol.AllowSpaces = True
        Me.xtbNewSymbol.AllowSplChars = False
        Me.xtbNewSymbol.Appearance = 0
        Me.xtbNewSymbol.AssocCtl = ""
        Me.xtbNewSymbol.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbNewSymbol.BorderStyle1 = 1
        Me.xtbNewSymbol.CaseType = xtb.xtb.eCaseType.UpperCase
        Me.xtbNewSymbol.DataType = xtb.xtb.eDataType.Str
        Me.xtbNewSymbol.DateMask = "dd/mm/yyyy"
        Me.xtbNewSymbol.DecimalPlaces = CType(0, Short)
        Me.xtbNewSymbol.DefaultText = ""
        Me.xtbNewSymbol.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbNewSymbol.Editable = True
        Me.xtbNewSymbol.FieldName = ""
        Me.xtbNewSymbol.ForeColor = System.Drawing.Color.Gray
        Me.xtbNewSymbol.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbNewSymbol.Location = New System.Drawing.Point(102, 36)
        Me.xtbNewSymbol.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbNewSymbol.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbNewSymbol.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbNewSymbol.MaintainState = True
        Me.xtbNewSymbol.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbNewSymbol.Name = "xtbNewSymbol"
        Me.xtbNewSymbol.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbNewSymbol.Persist = False
        Me.xtbNewSymbol.RangeMax = 0
        Me.xtbNewSymbol.RangeMin = 0
        Me.xtbNewSymbol.Required = True
        Me.xtbNewSymbol.SaveData = True
        Me.xtbNewSymbol.Size = New System.Drawing.Size(151, 21)
        Me.xtbNewSymbol.TabIndex = 2
        Me.xtbNewSymbol.TabOnReturnKey = True
        Me.xtbNewSymbol.ValidData = True
        Me.xtbNewSymbol.ValidKeys = ""
        Me.xtbNewSymbol.ValidKeysData = Nothing
        '
        'pnlchgSymb
        '
        Me.pnlchgSymb.Controls.Add(Me.ccbSeg)
        Me.pnlchgSymb.Controls.Add(Me.Button2)
        Me.pnlchgSymb.Controls.Add(Me.btnChgSym)
        Me.pnlchgSymb.Controls.Add(Me.lblMsg)
        Me.pnlchgSymb.Controls.Add(Me.xtbOldSymbol)
        Me.pnlchgSymb.Controls.Add(Me.xtbNewSymbol)
        Me.pnlchgSymb.Controls.Add(Me.lblOldSymbol)
        Me.pnlchgSymb.Controls.Add(Me.Label2)
        Me.pnlchgSymb.Controls.Add(Me.lblNewSymbol)
        Me.pnlchgSymb.Controls.Add(Me.lblSeg)
        Me.pnlchgSymb.Location = New System.Drawing.Point(7, 8)
        Me.pnlchgSymb.Name = "pnlchgSymb"
        Me.pnlchgSymb.Size = New System.Drawing.Size(263, 148)
        Me.pnlchgSymb.TabIndex = 3
        '
        'ccbSeg
        '
        Me.ccbSeg.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ccbSeg.CheckOnClick = True
        Me.ccbSeg.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ccbSeg.DropDownHeight = 1
        Me.ccbSeg.FormattingEnabled = True
        Me.ccbSeg.IntegralHeight = False
        Me.ccbSeg.Location = New System.Drawing.Point(102, 64)
        Me.ccbSeg.Name = "ccbSeg"
        Me.ccbSeg.Size = New System.Drawing.Size(151, 22)
        Me.ccbSeg.TabIndex = 18
        Me.ccbSeg.ValueSeparator = ", "
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(181, 92)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Revert"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnChgSym
        '
        Me.btnChgSym.Location = New System.Drawing.Point(79, 92)
        Me.btnChgSym.Name = "btnChgSym"
        Me.btnChgSym.Size = New System.Drawing.Size(96, 23)
        Me.btnChgSym.TabIndex = 4
        Me.btnChgSym.Text = "Change Symbol"
        Me.btnChgSym.UseVisualStyleBackColor = True
        '
        'cfgRiskAlert
        '
        Me.cfgRiskAlert.BackColor = System.Drawing.Color.Azure
        Me.cfgRiskAlert.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgRiskAlert.ColumnInfo = resources.GetString("cfgRiskAlert.ColumnInfo")
        Me.cfgRiskAlert.Location = New System.Drawing.Point(12, 235)
        Me.cfgRiskAlert.Name = "cfgRiskAlert"
        Me.cfgRiskAlert.Rows.Count = 5
        Me.cfgRiskAlert.Rows.DefaultSize = 18
        Me.cfgRiskAlert.Size = New System.Drawing.Size(236, 92)
        Me.cfgRiskAlert.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgRiskAlert.Styles"))
        Me.cfgRiskAlert.TabIndex = 4
        '
        'frmChgSym
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(275, 159)
        Me.Controls.Add(Me.cfgRiskAlert)
        Me.Controls.Add(Me.pnlchgSymb)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmChgSym"
        Me.Text = "Change Symbol"
        Me.pnlchgSymb.ResumeLayout(False)
        Me.pnlchgSymb.PerformLayout()
        CType(Me.cfgRiskAlert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSeg As System.Windows.Forms.Label
    Friend WithEvents lblOldSymbol As System.Windows.Forms.Label
    Friend WithEvents lblNewSymbol As System.Windows.Forms.Label
    Friend WithEvents xtbOldSymbol As xtb.xtb
    Friend WithEvents xtbNewSymbol As xtb.xtb
    Friend WithEvents pnlchgSymb As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnChgSym As System.Windows.Forms.Button
    Friend WithEvents cfgRiskAlert As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ccbSeg As CheckComboBoxTest.CheckedComboBox
End Class
