<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBulkPortfolioFile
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
        Me.cmbScripNames = New System.Windows.Forms.ComboBox
        Me.cmbExpiry = New System.Windows.Forms.ComboBox
        Me.lblScripNames = New DevExpress.XtraEditors.LabelControl
        Me.lblExpiry = New DevExpress.XtraEditors.LabelControl
        Me.btnSave = New System.Windows.Forms.Button
        Me.lblRate = New DevExpress.XtraEditors.LabelControl
        Me.btnClose = New System.Windows.Forms.Button
        Me.cmbBuySell = New System.Windows.Forms.ComboBox
        Me.lblBuuSell = New DevExpress.XtraEditors.LabelControl
        Me.lblMktLot = New DevExpress.XtraEditors.LabelControl
        Me.lblSegment = New DevExpress.XtraEditors.LabelControl
        Me.cmbSegment = New System.Windows.Forms.ComboBox
        Me.cmbCallPut = New System.Windows.Forms.ComboBox
        Me.cmbStrikePrice = New System.Windows.Forms.ComboBox
        Me.cmbSegType = New System.Windows.Forms.ComboBox
        Me.lblSegType = New DevExpress.XtraEditors.LabelControl
        Me.txtRate = New xtb.xtb(Me.components)
        Me.txtMktLot = New xtb.xtb(Me.components)
        Me.txtQty = New xtb.xtb(Me.components)
        Me.SuspendLayout()
        '
        'cmbScripNames
        '
        Me.cmbScripNames.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbScripNames.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbScripNames.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScripNames.FormattingEnabled = True
        Me.cmbScripNames.Location = New System.Drawing.Point(87, 36)
        Me.cmbScripNames.Name = "cmbScripNames"
        Me.cmbScripNames.Size = New System.Drawing.Size(107, 21)
        Me.cmbScripNames.TabIndex = 3
        '
        'cmbExpiry
        '
        Me.cmbExpiry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExpiry.FormattingEnabled = True
        Me.cmbExpiry.Location = New System.Drawing.Point(87, 63)
        Me.cmbExpiry.Name = "cmbExpiry"
        Me.cmbExpiry.Size = New System.Drawing.Size(107, 21)
        Me.cmbExpiry.TabIndex = 4
        '
        'lblScripNames
        '
        Me.lblScripNames.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScripNames.Location = New System.Drawing.Point(15, 39)
        Me.lblScripNames.Name = "lblScripNames"
        Me.lblScripNames.Size = New System.Drawing.Size(69, 13)
        Me.lblScripNames.TabIndex = 0
        Me.lblScripNames.Text = "Scrip Names"
        '
        'lblExpiry
        '
        Me.lblExpiry.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpiry.Location = New System.Drawing.Point(15, 66)
        Me.lblExpiry.Name = "lblExpiry"
        Me.lblExpiry.Size = New System.Drawing.Size(35, 13)
        Me.lblExpiry.TabIndex = 2
        Me.lblExpiry.Text = "Expiry"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(50, 183)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(77, 23)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblRate
        '
        Me.lblRate.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRate.Location = New System.Drawing.Point(15, 123)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(27, 13)
        Me.lblRate.TabIndex = 4
        Me.lblRate.Text = "Rate"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(145, 183)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(77, 23)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmbBuySell
        '
        Me.cmbBuySell.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuySell.FormattingEnabled = True
        Me.cmbBuySell.Items.AddRange(New Object() {"Buy", "Sell"})
        Me.cmbBuySell.Location = New System.Drawing.Point(87, 90)
        Me.cmbBuySell.Name = "cmbBuySell"
        Me.cmbBuySell.Size = New System.Drawing.Size(73, 21)
        Me.cmbBuySell.TabIndex = 7
        '
        'lblBuuSell
        '
        Me.lblBuuSell.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuuSell.Location = New System.Drawing.Point(15, 93)
        Me.lblBuuSell.Name = "lblBuuSell"
        Me.lblBuuSell.Size = New System.Drawing.Size(47, 13)
        Me.lblBuuSell.TabIndex = 11
        Me.lblBuuSell.Text = "Buy/Sell"
        '
        'lblMktLot
        '
        Me.lblMktLot.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMktLot.Location = New System.Drawing.Point(15, 151)
        Me.lblMktLot.Name = "lblMktLot"
        Me.lblMktLot.Size = New System.Drawing.Size(43, 13)
        Me.lblMktLot.TabIndex = 13
        Me.lblMktLot.Text = "Mkt Lot"
        '
        'lblSegment
        '
        Me.lblSegment.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSegment.Location = New System.Drawing.Point(15, 12)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(51, 13)
        Me.lblSegment.TabIndex = 14
        Me.lblSegment.Text = "Segment"
        '
        'cmbSegment
        '
        Me.cmbSegment.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbSegment.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbSegment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSegment.FormattingEnabled = True
        Me.cmbSegment.Location = New System.Drawing.Point(87, 9)
        Me.cmbSegment.Name = "cmbSegment"
        Me.cmbSegment.Size = New System.Drawing.Size(107, 21)
        Me.cmbSegment.TabIndex = 1
        '
        'cmbCallPut
        '
        Me.cmbCallPut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCallPut.FormattingEnabled = True
        Me.cmbCallPut.Location = New System.Drawing.Point(200, 63)
        Me.cmbCallPut.Name = "cmbCallPut"
        Me.cmbCallPut.Size = New System.Drawing.Size(73, 21)
        Me.cmbCallPut.TabIndex = 5
        '
        'cmbStrikePrice
        '
        Me.cmbStrikePrice.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbStrikePrice.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbStrikePrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStrikePrice.FormattingEnabled = True
        Me.cmbStrikePrice.Location = New System.Drawing.Point(279, 63)
        Me.cmbStrikePrice.Name = "cmbStrikePrice"
        Me.cmbStrikePrice.Size = New System.Drawing.Size(73, 21)
        Me.cmbStrikePrice.TabIndex = 6
        '
        'cmbSegType
        '
        Me.cmbSegType.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cmbSegType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbSegType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSegType.FormattingEnabled = True
        Me.cmbSegType.Location = New System.Drawing.Point(279, 9)
        Me.cmbSegType.Name = "cmbSegType"
        Me.cmbSegType.Size = New System.Drawing.Size(73, 21)
        Me.cmbSegType.TabIndex = 2
        '
        'lblSegType
        '
        Me.lblSegType.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSegType.Location = New System.Drawing.Point(221, 12)
        Me.lblSegType.Name = "lblSegType"
        Me.lblSegType.Size = New System.Drawing.Size(52, 13)
        Me.lblSegType.TabIndex = 16
        Me.lblSegType.Text = "Seg Type"
        '
        'txtRate
        '
        Me.txtRate.Alignment = 0
        Me.txtRate.AllowNegative = False
        Me.txtRate.AllowSpaces = False
        Me.txtRate.AllowSplChars = False
        Me.txtRate.Appearance = 0
        Me.txtRate.AssocCtl = ""
        Me.txtRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.txtRate.BorderStyle1 = CType(1, Short)
        Me.txtRate.CaseType = xtb.xtb.eCaseType.AllCaps
        Me.txtRate.DataType = xtb.xtb.eDataType.NumericData
        Me.txtRate.DateMask = "dd/mm/yyyy"
        Me.txtRate.DecimalPlaces = CType(2, Short)
        Me.txtRate.DefaultText = ""
        Me.txtRate.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.txtRate.Editable = True
        Me.txtRate.FieldName = ""
        Me.txtRate.ForeColor = System.Drawing.Color.Black
        Me.txtRate.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRate.Location = New System.Drawing.Point(87, 121)
        Me.txtRate.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.txtRate.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRate.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtRate.MaintainState = True
        Me.txtRate.MaxLength = 9
        Me.txtRate.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.txtRate.Name = "txtRate"
        Me.txtRate.Persist = False
        Me.txtRate.RangeMax = 0
        Me.txtRate.RangeMin = 0
        Me.txtRate.Required = True
        Me.txtRate.SaveData = True
        Me.txtRate.Size = New System.Drawing.Size(73, 21)
        Me.txtRate.TabIndex = 8
        Me.txtRate.TabOnReturnKey = True
        Me.txtRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtRate.ValidData = False
        Me.txtRate.ValidKeys = ""
        Me.txtRate.ValidKeysData = Nothing
        '
        'txtMktLot
        '
        Me.txtMktLot.Alignment = 0
        Me.txtMktLot.AllowNegative = False
        Me.txtMktLot.AllowSpaces = False
        Me.txtMktLot.AllowSplChars = False
        Me.txtMktLot.Appearance = 0
        Me.txtMktLot.AssocCtl = ""
        Me.txtMktLot.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.txtMktLot.BorderStyle1 = CType(1, Short)
        Me.txtMktLot.CaseType = xtb.xtb.eCaseType.AllCaps
        Me.txtMktLot.DataType = xtb.xtb.eDataType.NumericData
        Me.txtMktLot.DateMask = "dd/mm/yyyy"
        Me.txtMktLot.DecimalPlaces = CType(2, Short)
        Me.txtMktLot.DefaultText = ""
        Me.txtMktLot.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.txtMktLot.Editable = True
        Me.txtMktLot.FieldName = ""
        Me.txtMktLot.ForeColor = System.Drawing.Color.Black
        Me.txtMktLot.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtMktLot.Location = New System.Drawing.Point(86, 147)
        Me.txtMktLot.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.txtMktLot.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtMktLot.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtMktLot.MaintainState = True
        Me.txtMktLot.MaxLength = 4
        Me.txtMktLot.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.txtMktLot.Name = "txtMktLot"
        Me.txtMktLot.Persist = False
        Me.txtMktLot.RangeMax = 0
        Me.txtMktLot.RangeMin = 0
        Me.txtMktLot.Required = True
        Me.txtMktLot.SaveData = True
        Me.txtMktLot.Size = New System.Drawing.Size(73, 21)
        Me.txtMktLot.TabIndex = 9
        Me.txtMktLot.TabOnReturnKey = True
        Me.txtMktLot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtMktLot.ValidData = False
        Me.txtMktLot.ValidKeys = ""
        Me.txtMktLot.ValidKeysData = Nothing
        '
        'txtQty
        '
        Me.txtQty.Alignment = 0
        Me.txtQty.AllowNegative = False
        Me.txtQty.AllowSpaces = False
        Me.txtQty.AllowSplChars = False
        Me.txtQty.Appearance = 0
        Me.txtQty.AssocCtl = ""
        Me.txtQty.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.txtQty.BorderStyle1 = CType(1, Short)
        Me.txtQty.CaseType = xtb.xtb.eCaseType.AllCaps
        Me.txtQty.DataType = xtb.xtb.eDataType.NumericData
        Me.txtQty.DateMask = "dd/mm/yyyy"
        Me.txtQty.DecimalPlaces = CType(2, Short)
        Me.txtQty.DefaultText = ""
        Me.txtQty.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.txtQty.Editable = False
        Me.txtQty.FieldName = ""
        Me.txtQty.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtQty.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtQty.Location = New System.Drawing.Point(166, 147)
        Me.txtQty.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.txtQty.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtQty.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtQty.MaintainState = True
        Me.txtQty.MaxLength = 50
        Me.txtQty.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Persist = False
        Me.txtQty.RangeMax = 0
        Me.txtQty.RangeMin = 0
        Me.txtQty.ReadOnly = True
        Me.txtQty.Required = True
        Me.txtQty.SaveData = True
        Me.txtQty.Size = New System.Drawing.Size(73, 21)
        Me.txtQty.TabIndex = 19
        Me.txtQty.TabOnReturnKey = True
        Me.txtQty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtQty.ValidData = False
        Me.txtQty.ValidKeys = ""
        Me.txtQty.ValidKeysData = Nothing
        '
        'frmBulkPortfolioFile
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(357, 221)
        Me.Controls.Add(Me.txtQty)
        Me.Controls.Add(Me.txtMktLot)
        Me.Controls.Add(Me.txtRate)
        Me.Controls.Add(Me.lblSegType)
        Me.Controls.Add(Me.cmbSegType)
        Me.Controls.Add(Me.cmbStrikePrice)
        Me.Controls.Add(Me.cmbCallPut)
        Me.Controls.Add(Me.cmbSegment)
        Me.Controls.Add(Me.lblSegment)
        Me.Controls.Add(Me.lblMktLot)
        Me.Controls.Add(Me.lblBuuSell)
        Me.Controls.Add(Me.cmbBuySell)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblRate)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblExpiry)
        Me.Controls.Add(Me.lblScripNames)
        Me.Controls.Add(Me.cmbExpiry)
        Me.Controls.Add(Me.cmbScripNames)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmBulkPortfolioFile"
        Me.Text = "Bulk Portfolio File"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbScripNames As System.Windows.Forms.ComboBox
    Friend WithEvents cmbExpiry As System.Windows.Forms.ComboBox
    Friend WithEvents lblScripNames As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblExpiry As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblRate As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cmbBuySell As System.Windows.Forms.ComboBox
    Friend WithEvents lblBuuSell As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMktLot As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSegment As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbSegment As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCallPut As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStrikePrice As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSegType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSegType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtRate As xtb.xtb
    Friend WithEvents txtMktLot As xtb.xtb
    Friend WithEvents txtQty As xtb.xtb
End Class
