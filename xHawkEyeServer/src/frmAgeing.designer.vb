<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAgeing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAgeing))
        Me.lblBalanceType = New System.Windows.Forms.Label()
        Me.lblTradeInfo = New System.Windows.Forms.Label()
        Me.lblBalanceInfo = New System.Windows.Forms.Label()
        Me.lblBalanceRs = New System.Windows.Forms.Label()
        Me.cmbBalanceType = New System.Windows.Forms.ComboBox()
        Me.xtbBalanceInfo = New xtb.xtb(Me.components)
        Me.xtbTradeInfo = New xtb.xtb(Me.components)
        Me.xtbBalanceRs = New xtb.xtb(Me.components)
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cmbClientType = New System.Windows.Forms.ComboBox()
        Me.lblClientType = New System.Windows.Forms.Label()
        Me.c1fgAgeingData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkClientCode = New System.Windows.Forms.CheckBox()
        Me.chkLedbal = New System.Windows.Forms.CheckBox()
        Me.chkDatadt = New System.Windows.Forms.CheckBox()
        CType(Me.c1fgAgeingData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblBalanceType
        '
        Me.lblBalanceType.AutoSize = True
        Me.lblBalanceType.Location = New System.Drawing.Point(80, 15)
        Me.lblBalanceType.Name = "lblBalanceType"
        Me.lblBalanceType.Size = New System.Drawing.Size(71, 13)
        Me.lblBalanceType.TabIndex = 0
        Me.lblBalanceType.Text = "Balance Type"
        '
        'lblTradeInfo
        '
        Me.lblTradeInfo.AutoSize = True
        Me.lblTradeInfo.Location = New System.Drawing.Point(12, 96)
        Me.lblTradeInfo.Name = "lblTradeInfo"
        Me.lblTradeInfo.Size = New System.Drawing.Size(139, 13)
        Me.lblTradeInfo.TabIndex = 3
        Me.lblTradeInfo.Text = "Not Traded Since Last Days"
        '
        'lblBalanceInfo
        '
        Me.lblBalanceInfo.AutoSize = True
        Me.lblBalanceInfo.Location = New System.Drawing.Point(26, 69)
        Me.lblBalanceInfo.Name = "lblBalanceInfo"
        Me.lblBalanceInfo.Size = New System.Drawing.Size(125, 13)
        Me.lblBalanceInfo.TabIndex = 2
        Me.lblBalanceInfo.Text = "Balance More Than Days"
        '
        'lblBalanceRs
        '
        Me.lblBalanceRs.AutoSize = True
        Me.lblBalanceRs.Location = New System.Drawing.Point(90, 120)
        Me.lblBalanceRs.Name = "lblBalanceRs"
        Me.lblBalanceRs.Size = New System.Drawing.Size(63, 13)
        Me.lblBalanceRs.TabIndex = 4
        Me.lblBalanceRs.Text = "Balance Rs."
        '
        'cmbBalanceType
        '
        Me.cmbBalanceType.FormattingEnabled = True
        Me.cmbBalanceType.Location = New System.Drawing.Point(157, 12)
        Me.cmbBalanceType.Name = "cmbBalanceType"
        Me.cmbBalanceType.Size = New System.Drawing.Size(121, 21)
        Me.cmbBalanceType.TabIndex = 7
        '
        'xtbBalanceInfo
        '
        Me.xtbBalanceInfo.Alignment = 0
        Me.xtbBalanceInfo.AllowNegative = False
        Me.xtbBalanceInfo.AllowSpaces = False
        Me.xtbBalanceInfo.AllowSplChars = False
        Me.xtbBalanceInfo.Appearance = 0
        Me.xtbBalanceInfo.AssocCtl = ""
        Me.xtbBalanceInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBalanceInfo.BorderStyle1 = 1
        Me.xtbBalanceInfo.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbBalanceInfo.DataType = xtb.xtb.eDataType.Int16
        Me.xtbBalanceInfo.DateMask = "dd/mm/yyyy"
        Me.xtbBalanceInfo.DecimalPlaces = CType(2, Short)
        Me.xtbBalanceInfo.DefaultText = ""
        Me.xtbBalanceInfo.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbBalanceInfo.Editable = True
        Me.xtbBalanceInfo.FieldName = ""
        Me.xtbBalanceInfo.ForeColor = System.Drawing.Color.Gray
        Me.xtbBalanceInfo.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBalanceInfo.Location = New System.Drawing.Point(157, 66)
        Me.xtbBalanceInfo.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbBalanceInfo.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBalanceInfo.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBalanceInfo.MaintainState = True
        Me.xtbBalanceInfo.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBalanceInfo.Name = "xtbBalanceInfo"
        Me.xtbBalanceInfo.Persist = False
        Me.xtbBalanceInfo.RangeMax = 0R
        Me.xtbBalanceInfo.RangeMin = 0R
        Me.xtbBalanceInfo.Required = False
        Me.xtbBalanceInfo.SaveData = True
        Me.xtbBalanceInfo.Size = New System.Drawing.Size(100, 21)
        Me.xtbBalanceInfo.TabIndex = 10
        Me.xtbBalanceInfo.TabOnReturnKey = True
        Me.xtbBalanceInfo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbBalanceInfo.ValidData = True
        Me.xtbBalanceInfo.ValidKeys = ""
        Me.xtbBalanceInfo.ValidKeysData = Nothing
        '
        'xtbTradeInfo
        '
        Me.xtbTradeInfo.Alignment = 0
        Me.xtbTradeInfo.AllowNegative = False
        Me.xtbTradeInfo.AllowSpaces = False
        Me.xtbTradeInfo.AllowSplChars = False
        Me.xtbTradeInfo.Appearance = 0
        Me.xtbTradeInfo.AssocCtl = ""
        Me.xtbTradeInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbTradeInfo.BorderStyle1 = 1
        Me.xtbTradeInfo.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbTradeInfo.DataType = xtb.xtb.eDataType.Int16
        Me.xtbTradeInfo.DateMask = "dd/mm/yyyy"
        Me.xtbTradeInfo.DecimalPlaces = CType(2, Short)
        Me.xtbTradeInfo.DefaultText = ""
        Me.xtbTradeInfo.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbTradeInfo.Editable = True
        Me.xtbTradeInfo.FieldName = ""
        Me.xtbTradeInfo.ForeColor = System.Drawing.Color.Gray
        Me.xtbTradeInfo.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbTradeInfo.Location = New System.Drawing.Point(157, 93)
        Me.xtbTradeInfo.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbTradeInfo.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbTradeInfo.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbTradeInfo.MaintainState = True
        Me.xtbTradeInfo.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbTradeInfo.Name = "xtbTradeInfo"
        Me.xtbTradeInfo.Persist = False
        Me.xtbTradeInfo.RangeMax = 0R
        Me.xtbTradeInfo.RangeMin = 0R
        Me.xtbTradeInfo.Required = False
        Me.xtbTradeInfo.SaveData = True
        Me.xtbTradeInfo.Size = New System.Drawing.Size(100, 21)
        Me.xtbTradeInfo.TabIndex = 11
        Me.xtbTradeInfo.TabOnReturnKey = True
        Me.xtbTradeInfo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbTradeInfo.ValidData = True
        Me.xtbTradeInfo.ValidKeys = ""
        Me.xtbTradeInfo.ValidKeysData = Nothing
        '
        'xtbBalanceRs
        '
        Me.xtbBalanceRs.Alignment = 0
        Me.xtbBalanceRs.AllowNegative = False
        Me.xtbBalanceRs.AllowSpaces = True
        Me.xtbBalanceRs.AllowSplChars = False
        Me.xtbBalanceRs.Appearance = 0
        Me.xtbBalanceRs.AssocCtl = ""
        Me.xtbBalanceRs.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBalanceRs.BorderStyle1 = 1
        Me.xtbBalanceRs.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbBalanceRs.DataType = xtb.xtb.eDataType.NonNegativeInteger
        Me.xtbBalanceRs.DateMask = "dd/mm/yyyy"
        Me.xtbBalanceRs.DecimalPlaces = CType(0, Short)
        Me.xtbBalanceRs.DefaultText = ""
        Me.xtbBalanceRs.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbBalanceRs.Editable = True
        Me.xtbBalanceRs.FieldName = ""
        Me.xtbBalanceRs.ForeColor = System.Drawing.Color.Gray
        Me.xtbBalanceRs.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBalanceRs.Location = New System.Drawing.Point(157, 120)
        Me.xtbBalanceRs.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbBalanceRs.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBalanceRs.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBalanceRs.MaintainState = True
        Me.xtbBalanceRs.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBalanceRs.Name = "xtbBalanceRs"
        Me.xtbBalanceRs.Persist = False
        Me.xtbBalanceRs.RangeMax = 0R
        Me.xtbBalanceRs.RangeMin = 0R
        Me.xtbBalanceRs.Required = False
        Me.xtbBalanceRs.SaveData = True
        Me.xtbBalanceRs.Size = New System.Drawing.Size(100, 21)
        Me.xtbBalanceRs.TabIndex = 12
        Me.xtbBalanceRs.TabOnReturnKey = True
        Me.xtbBalanceRs.ValidData = True
        Me.xtbBalanceRs.ValidKeys = ""
        Me.xtbBalanceRs.ValidKeysData = Nothing
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(41, 170)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(75, 23)
        Me.btnSubmit.TabIndex = 15
        Me.btnSubmit.Text = "Submit"
        Me.btnSubmit.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(122, 170)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 16
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(203, 170)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 17
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmbClientType
        '
        Me.cmbClientType.FormattingEnabled = True
        Me.cmbClientType.Location = New System.Drawing.Point(157, 39)
        Me.cmbClientType.Name = "cmbClientType"
        Me.cmbClientType.Size = New System.Drawing.Size(121, 21)
        Me.cmbClientType.TabIndex = 8
        '
        'lblClientType
        '
        Me.lblClientType.AutoSize = True
        Me.lblClientType.Location = New System.Drawing.Point(90, 42)
        Me.lblClientType.Name = "lblClientType"
        Me.lblClientType.Size = New System.Drawing.Size(61, 13)
        Me.lblClientType.TabIndex = 1
        Me.lblClientType.Text = "Client Type"
        '
        'c1fgAgeingData
        '
        Me.c1fgAgeingData.ColumnInfo = "3,0,0,0,0,90,Columns:"
        Me.c1fgAgeingData.Location = New System.Drawing.Point(12, 199)
        Me.c1fgAgeingData.Name = "c1fgAgeingData"
        Me.c1fgAgeingData.Rows.Count = 1
        Me.c1fgAgeingData.Rows.DefaultSize = 18
        Me.c1fgAgeingData.Size = New System.Drawing.Size(272, 406)
        Me.c1fgAgeingData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgAgeingData.Styles"))
        Me.c1fgAgeingData.TabIndex = 18
        '
        'chkClientCode
        '
        Me.chkClientCode.AutoSize = True
        Me.chkClientCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClientCode.Location = New System.Drawing.Point(76, 147)
        Me.chkClientCode.Name = "chkClientCode"
        Me.chkClientCode.Size = New System.Drawing.Size(81, 17)
        Me.chkClientCode.TabIndex = 21
        Me.chkClientCode.Text = "Client Code"
        Me.chkClientCode.UseVisualStyleBackColor = True
        '
        'chkLedbal
        '
        Me.chkLedbal.AutoSize = True
        Me.chkLedbal.Location = New System.Drawing.Point(163, 147)
        Me.chkLedbal.Name = "chkLedbal"
        Me.chkLedbal.Size = New System.Drawing.Size(60, 17)
        Me.chkLedbal.TabIndex = 20
        Me.chkLedbal.Text = "Led Bal"
        Me.chkLedbal.UseVisualStyleBackColor = True
        '
        'chkDatadt
        '
        Me.chkDatadt.AutoSize = True
        Me.chkDatadt.Location = New System.Drawing.Point(229, 147)
        Me.chkDatadt.Name = "chkDatadt"
        Me.chkDatadt.Size = New System.Drawing.Size(49, 17)
        Me.chkDatadt.TabIndex = 19
        Me.chkDatadt.Text = "Date"
        Me.chkDatadt.UseVisualStyleBackColor = True
        '
        'frmAgeing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(297, 618)
        Me.Controls.Add(Me.chkClientCode)
        Me.Controls.Add(Me.chkLedbal)
        Me.Controls.Add(Me.chkDatadt)
        Me.Controls.Add(Me.c1fgAgeingData)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnSubmit)
        Me.Controls.Add(Me.xtbBalanceRs)
        Me.Controls.Add(Me.xtbTradeInfo)
        Me.Controls.Add(Me.xtbBalanceInfo)
        Me.Controls.Add(Me.cmbClientType)
        Me.Controls.Add(Me.cmbBalanceType)
        Me.Controls.Add(Me.lblBalanceRs)
        Me.Controls.Add(Me.lblTradeInfo)
        Me.Controls.Add(Me.lblBalanceInfo)
        Me.Controls.Add(Me.lblClientType)
        Me.Controls.Add(Me.lblBalanceType)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MaximizeBox = False
        Me.Name = "frmAgeing"
        Me.Text = "Ageing File"
        CType(Me.c1fgAgeingData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBalanceType As System.Windows.Forms.Label
    Friend WithEvents lblTradeInfo As System.Windows.Forms.Label
    Friend WithEvents lblBalanceInfo As System.Windows.Forms.Label
    Friend WithEvents lblBalanceRs As System.Windows.Forms.Label
    Friend WithEvents cmbBalanceType As System.Windows.Forms.ComboBox
    Friend WithEvents xtbBalanceInfo As xtb.xtb
    Friend WithEvents xtbTradeInfo As xtb.xtb
    Friend WithEvents xtbBalanceRs As xtb.xtb
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cmbClientType As System.Windows.Forms.ComboBox
    Friend WithEvents lblClientType As System.Windows.Forms.Label
    Friend WithEvents c1fgAgeingData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkClientCode As System.Windows.Forms.CheckBox
    Friend WithEvents chkLedbal As System.Windows.Forms.CheckBox
    Friend WithEvents chkDatadt As System.Windows.Forms.CheckBox
End Class
