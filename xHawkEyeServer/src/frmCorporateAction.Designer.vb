<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorporateAction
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
        Me.grpunderLyScrips = New System.Windows.Forms.GroupBox()
        Me.pickEffectiveDate = New System.Windows.Forms.DateTimePicker()
        Me.lblExdate = New System.Windows.Forms.Label()
        Me.cmbUnderlying = New System.Windows.Forms.ComboBox()
        Me.lblUnderlying = New System.Windows.Forms.Label()
        Me.grbCorporateAction = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.grbRatio = New System.Windows.Forms.GroupBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.xtbRatioFrom = New xtb.xtb(Me.components)
        Me.xtbRatioTo = New xtb.xtb(Me.components)
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.rdbSplit = New System.Windows.Forms.RadioButton()
        Me.rdbBonous = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnPost = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.grpunderLyScrips.SuspendLayout()
        Me.grbCorporateAction.SuspendLayout()
        Me.grbRatio.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpunderLyScrips
        '
        Me.grpunderLyScrips.Controls.Add(Me.pickEffectiveDate)
        Me.grpunderLyScrips.Controls.Add(Me.lblExdate)
        Me.grpunderLyScrips.Controls.Add(Me.cmbUnderlying)
        Me.grpunderLyScrips.Controls.Add(Me.lblUnderlying)
        Me.grpunderLyScrips.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grpunderLyScrips.Location = New System.Drawing.Point(12, 39)
        Me.grpunderLyScrips.Name = "grpunderLyScrips"
        Me.grpunderLyScrips.Size = New System.Drawing.Size(387, 47)
        Me.grpunderLyScrips.TabIndex = 0
        Me.grpunderLyScrips.TabStop = False
        Me.grpunderLyScrips.Text = "Underlying Scrip"
        '
        'pickEffectiveDate
        '
        Me.pickEffectiveDate.CustomFormat = "dd-MMM-yyyy"
        Me.pickEffectiveDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickEffectiveDate.Location = New System.Drawing.Point(268, 16)
        Me.pickEffectiveDate.Name = "pickEffectiveDate"
        Me.pickEffectiveDate.Size = New System.Drawing.Size(107, 21)
        Me.pickEffectiveDate.TabIndex = 8
        '
        'lblExdate
        '
        Me.lblExdate.AutoSize = True
        Me.lblExdate.ForeColor = System.Drawing.Color.White
        Me.lblExdate.Location = New System.Drawing.Point(196, 19)
        Me.lblExdate.Name = "lblExdate"
        Me.lblExdate.Size = New System.Drawing.Size(63, 13)
        Me.lblExdate.TabIndex = 7
        Me.lblExdate.Text = "Expiry Date"
        '
        'cmbUnderlying
        '
        Me.cmbUnderlying.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnderlying.FormattingEnabled = True
        Me.cmbUnderlying.Location = New System.Drawing.Point(84, 16)
        Me.cmbUnderlying.Name = "cmbUnderlying"
        Me.cmbUnderlying.Size = New System.Drawing.Size(92, 21)
        Me.cmbUnderlying.TabIndex = 1
        '
        'lblUnderlying
        '
        Me.lblUnderlying.AutoSize = True
        Me.lblUnderlying.ForeColor = System.Drawing.Color.White
        Me.lblUnderlying.Location = New System.Drawing.Point(13, 19)
        Me.lblUnderlying.Name = "lblUnderlying"
        Me.lblUnderlying.Size = New System.Drawing.Size(62, 13)
        Me.lblUnderlying.TabIndex = 0
        Me.lblUnderlying.Text = "Select Scrip"
        '
        'grbCorporateAction
        '
        Me.grbCorporateAction.Controls.Add(Me.RadioButton1)
        Me.grbCorporateAction.Controls.Add(Me.grbRatio)
        Me.grbCorporateAction.Controls.Add(Me.rdbSplit)
        Me.grbCorporateAction.Controls.Add(Me.rdbBonous)
        Me.grbCorporateAction.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grbCorporateAction.Location = New System.Drawing.Point(12, 92)
        Me.grbCorporateAction.Name = "grbCorporateAction"
        Me.grbCorporateAction.Size = New System.Drawing.Size(387, 133)
        Me.grbCorporateAction.TabIndex = 1
        Me.grbCorporateAction.TabStop = False
        Me.grbCorporateAction.Text = "Adjustment Details"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.RadioButton1.Location = New System.Drawing.Point(41, 95)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(55, 17)
        Me.RadioButton1.TabIndex = 9
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Rights"
        Me.RadioButton1.UseVisualStyleBackColor = True
        Me.RadioButton1.Visible = False
        '
        'grbRatio
        '
        Me.grbRatio.Controls.Add(Me.lblTo)
        Me.grbRatio.Controls.Add(Me.xtbRatioFrom)
        Me.grbRatio.Controls.Add(Me.xtbRatioTo)
        Me.grbRatio.Controls.Add(Me.lblFrom)
        Me.grbRatio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.grbRatio.Location = New System.Drawing.Point(144, 23)
        Me.grbRatio.Name = "grbRatio"
        Me.grbRatio.Size = New System.Drawing.Size(231, 100)
        Me.grbRatio.TabIndex = 6
        Me.grbRatio.TabStop = False
        Me.grbRatio.Text = "Ratio"
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTo.Location = New System.Drawing.Point(6, 57)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(90, 13)
        Me.lblTo.TabIndex = 6
        Me.lblTo.Text = "Adjusted Position"
        '
        'xtbRatioFrom
        '
        Me.xtbRatioFrom.Alignment = CType(0, Short)
        Me.xtbRatioFrom.AllowNegative = False
        Me.xtbRatioFrom.AllowSpaces = False
        Me.xtbRatioFrom.AllowSplChars = False
        Me.xtbRatioFrom.Appearance = CType(0, Short)
        Me.xtbRatioFrom.AssocCtl = ""
        Me.xtbRatioFrom.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbRatioFrom.BorderStyle1 = 1
        Me.xtbRatioFrom.CaseType = xtb.xtb.eCaseType.xtl_CASE_FREEVALUE
        Me.xtbRatioFrom.DataType = xtb.xtb.eDataType.xtl_DTYP_CURRENCYDOLLARS
        Me.xtbRatioFrom.DateMask = ""
        Me.xtbRatioFrom.DecimalPlaces = CType(2, Short)
        Me.xtbRatioFrom.DefaultText = ""
        Me.xtbRatioFrom.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbRatioFrom.Editable = True
        Me.xtbRatioFrom.FieldName = ""
        Me.xtbRatioFrom.ForeColor = System.Drawing.Color.Gray
        Me.xtbRatioFrom.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbRatioFrom.Location = New System.Drawing.Point(135, 14)
        Me.xtbRatioFrom.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbRatioFrom.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbRatioFrom.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbRatioFrom.MaintainState = True
        Me.xtbRatioFrom.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbRatioFrom.Name = "xtbRatioFrom"
        Me.xtbRatioFrom.Persist = False
        Me.xtbRatioFrom.RangeMax = 0.0R
        Me.xtbRatioFrom.RangeMin = 0.0R
        Me.xtbRatioFrom.Required = False
        Me.xtbRatioFrom.SaveData = True
        Me.xtbRatioFrom.Size = New System.Drawing.Size(66, 21)
        Me.xtbRatioFrom.TabIndex = 16
        Me.xtbRatioFrom.TabOnReturnKey = True
        Me.xtbRatioFrom.Tag = "bonus"
        Me.xtbRatioFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbRatioFrom.ValidData = True
        Me.xtbRatioFrom.ValidKeys = ""
        Me.xtbRatioFrom.ValidKeysData = Nothing
        '
        'xtbRatioTo
        '
        Me.xtbRatioTo.Alignment = CType(0, Short)
        Me.xtbRatioTo.AllowNegative = False
        Me.xtbRatioTo.AllowSpaces = False
        Me.xtbRatioTo.AllowSplChars = False
        Me.xtbRatioTo.Appearance = CType(0, Short)
        Me.xtbRatioTo.AssocCtl = ""
        Me.xtbRatioTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbRatioTo.BorderStyle1 = 1
        Me.xtbRatioTo.CaseType = xtb.xtb.eCaseType.xtl_CASE_FREEVALUE
        Me.xtbRatioTo.DataType = xtb.xtb.eDataType.xtl_DTYP_CURRENCYDOLLARS
        Me.xtbRatioTo.DateMask = ""
        Me.xtbRatioTo.DecimalPlaces = CType(2, Short)
        Me.xtbRatioTo.DefaultText = ""
        Me.xtbRatioTo.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbRatioTo.Editable = True
        Me.xtbRatioTo.FieldName = ""
        Me.xtbRatioTo.ForeColor = System.Drawing.Color.Gray
        Me.xtbRatioTo.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbRatioTo.Location = New System.Drawing.Point(135, 54)
        Me.xtbRatioTo.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbRatioTo.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbRatioTo.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbRatioTo.MaintainState = True
        Me.xtbRatioTo.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbRatioTo.Name = "xtbRatioTo"
        Me.xtbRatioTo.Persist = False
        Me.xtbRatioTo.RangeMax = 0.0R
        Me.xtbRatioTo.RangeMin = 0.0R
        Me.xtbRatioTo.Required = False
        Me.xtbRatioTo.SaveData = True
        Me.xtbRatioTo.Size = New System.Drawing.Size(66, 21)
        Me.xtbRatioTo.TabIndex = 15
        Me.xtbRatioTo.TabOnReturnKey = True
        Me.xtbRatioTo.Tag = "bonus"
        Me.xtbRatioTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbRatioTo.ValidData = True
        Me.xtbRatioTo.ValidKeys = ""
        Me.xtbRatioTo.ValidKeysData = Nothing
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.lblFrom.Location = New System.Drawing.Point(12, 17)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(84, 13)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "Existing Position"
        '
        'rdbSplit
        '
        Me.rdbSplit.AutoSize = True
        Me.rdbSplit.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.rdbSplit.Location = New System.Drawing.Point(41, 64)
        Me.rdbSplit.Name = "rdbSplit"
        Me.rdbSplit.Size = New System.Drawing.Size(45, 17)
        Me.rdbSplit.TabIndex = 8
        Me.rdbSplit.TabStop = True
        Me.rdbSplit.Text = "Split"
        Me.rdbSplit.UseVisualStyleBackColor = True
        '
        'rdbBonous
        '
        Me.rdbBonous.AutoSize = True
        Me.rdbBonous.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.rdbBonous.Location = New System.Drawing.Point(41, 36)
        Me.rdbBonous.Name = "rdbBonous"
        Me.rdbBonous.Size = New System.Drawing.Size(54, 17)
        Me.rdbBonous.TabIndex = 1
        Me.rdbBonous.TabStop = True
        Me.rdbBonous.Tag = "bonus"
        Me.rdbBonous.Text = "Bonus"
        Me.rdbBonous.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label1.Location = New System.Drawing.Point(25, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Exchange"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Label2.Location = New System.Drawing.Point(208, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Segment"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"NSE & BSE", "NSE", "BSE"})
        Me.ComboBox1.Location = New System.Drawing.Point(96, 12)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(92, 21)
        Me.ComboBox1.TabIndex = 9
        Me.ComboBox1.Visible = False
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"FNO", "EQ", "BOTH"})
        Me.ComboBox2.Location = New System.Drawing.Point(280, 12)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(107, 21)
        Me.ComboBox2.TabIndex = 10
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridControl1.Location = New System.Drawing.Point(0, 258)
        Me.GridControl1.LookAndFeel.SkinName = "DevExpress Dark Style"
        Me.GridControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(408, 223)
        Me.GridControl1.TabIndex = 13
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.DarkGreen
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(204, 228)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 23)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "Execute"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Location = New System.Drawing.Point(334, 228)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 23)
        Me.btnClose.TabIndex = 17
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnPost
        '
        Me.btnPost.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnPost.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPost.Location = New System.Drawing.Point(19, 229)
        Me.btnPost.Name = "btnPost"
        Me.btnPost.Size = New System.Drawing.Size(56, 23)
        Me.btnPost.TabIndex = 16
        Me.btnPost.Text = "Post"
        Me.btnPost.UseVisualStyleBackColor = False
        Me.btnPost.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.Color.SeaGreen
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.Location = New System.Drawing.Point(128, 229)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(56, 23)
        Me.btnUpdate.TabIndex = 15
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = False
        Me.btnUpdate.Visible = False
        '
        'btnUndo
        '
        Me.btnUndo.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnUndo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUndo.Location = New System.Drawing.Point(274, 228)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(51, 23)
        Me.btnUndo.TabIndex = 14
        Me.btnUndo.Text = "Undo"
        Me.btnUndo.UseVisualStyleBackColor = False
        '
        'frmCorporateAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(408, 481)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPost)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnUndo)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grbCorporateAction)
        Me.Controls.Add(Me.grpunderLyScrips)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.Name = "frmCorporateAction"
        Me.Text = "Corporate Action"
        Me.grpunderLyScrips.ResumeLayout(False)
        Me.grpunderLyScrips.PerformLayout()
        Me.grbCorporateAction.ResumeLayout(False)
        Me.grbCorporateAction.PerformLayout()
        Me.grbRatio.ResumeLayout(False)
        Me.grbRatio.PerformLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpunderLyScrips As System.Windows.Forms.GroupBox
    Friend WithEvents cmbUnderlying As System.Windows.Forms.ComboBox
    Friend WithEvents lblUnderlying As System.Windows.Forms.Label
    Friend WithEvents grbCorporateAction As System.Windows.Forms.GroupBox
    Friend WithEvents rdbBonous As System.Windows.Forms.RadioButton
    Friend WithEvents xtbRatioFrom As xtb.xtb
    Friend WithEvents xtbRatioTo As xtb.xtb
    Friend WithEvents rdbSplit As System.Windows.Forms.RadioButton
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents pickEffectiveDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblExdate As System.Windows.Forms.Label
    Friend WithEvents grbRatio As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPost As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnUndo As System.Windows.Forms.Button
End Class
