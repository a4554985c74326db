<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateMaalFodo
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
        Me.xtbMaalPhodoCreatedby = New xtb.xtb(Me.components)
        Me.xtbPercent = New xtb.xtb(Me.components)
        Me.btnMaalFodo = New System.Windows.Forms.Button()
        Me.pgb = New System.Windows.Forms.ProgressBar()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cmbTradeTime = New System.Windows.Forms.ComboBox()
        Me.lblPerc = New System.Windows.Forms.Label()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.pnlCALLEREN = New System.Windows.Forms.Panel()
        Me.pnlElmeVex = New System.Windows.Forms.Panel()
        Me.cmbNbType = New System.Windows.Forms.ComboBox()
        Me.lblNbType = New System.Windows.Forms.Label()
        Me.cmbSegment = New System.Windows.Forms.ComboBox()
        Me.lblSegment = New System.Windows.Forms.Label()
        Me.lblPercTo = New System.Windows.Forms.Label()
        Me.lblPercFrom = New System.Windows.Forms.Label()
        Me.xtbPercTo = New xtb.xtb(Me.components)
        Me.xtbPercFrom = New xtb.xtb(Me.components)
        Me.pnlCALLEREN.SuspendLayout()
        Me.pnlElmeVex.SuspendLayout()
        Me.SuspendLayout()
        '
        'xtbMaalPhodoCreatedby
        '
        Me.xtbMaalPhodoCreatedby.Alignment = 0
        Me.xtbMaalPhodoCreatedby.AllowNegative = False
        Me.xtbMaalPhodoCreatedby.AllowSpaces = False
        Me.xtbMaalPhodoCreatedby.AllowSplChars = False
        Me.xtbMaalPhodoCreatedby.Appearance = 0
        Me.xtbMaalPhodoCreatedby.AssocCtl = ""
        Me.xtbMaalPhodoCreatedby.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMaalPhodoCreatedby.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbMaalPhodoCreatedby.BorderStyle1 = 1
        Me.xtbMaalPhodoCreatedby.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbMaalPhodoCreatedby.DataType = CType(4, xtb.xtb.eDataType)
        Me.xtbMaalPhodoCreatedby.DateMask = "dd/mm/yyyy"
        Me.xtbMaalPhodoCreatedby.DecimalPlaces = CType(0, Short)
        Me.xtbMaalPhodoCreatedby.DefaultText = ""
        Me.xtbMaalPhodoCreatedby.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbMaalPhodoCreatedby.Editable = True
        Me.xtbMaalPhodoCreatedby.FieldName = ""
        Me.xtbMaalPhodoCreatedby.ForeColor = System.Drawing.Color.Gray
        Me.xtbMaalPhodoCreatedby.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMaalPhodoCreatedby.Location = New System.Drawing.Point(53, 21)
        Me.xtbMaalPhodoCreatedby.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbMaalPhodoCreatedby.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMaalPhodoCreatedby.MaintainState = True
        Me.xtbMaalPhodoCreatedby.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMaalPhodoCreatedby.Name = "xtbMaalPhodoCreatedby"
        Me.xtbMaalPhodoCreatedby.Persist = False
        Me.xtbMaalPhodoCreatedby.RangeMax = 0R
        Me.xtbMaalPhodoCreatedby.RangeMin = 0R
        Me.xtbMaalPhodoCreatedby.Required = False
        Me.xtbMaalPhodoCreatedby.SaveData = True
        Me.xtbMaalPhodoCreatedby.Size = New System.Drawing.Size(89, 21)
        Me.xtbMaalPhodoCreatedby.TabIndex = 1
        Me.xtbMaalPhodoCreatedby.TabOnReturnKey = True
        Me.xtbMaalPhodoCreatedby.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbMaalPhodoCreatedby.ValidData = False
        Me.xtbMaalPhodoCreatedby.ValidKeys = ""
        Me.xtbMaalPhodoCreatedby.ValidKeysData = Nothing
        '
        'xtbPercent
        '
        Me.xtbPercent.Alignment = 0
        Me.xtbPercent.AllowNegative = False
        Me.xtbPercent.AllowSpaces = False
        Me.xtbPercent.AllowSplChars = False
        Me.xtbPercent.Appearance = 0
        Me.xtbPercent.AssocCtl = ""
        Me.xtbPercent.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPercent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbPercent.BorderStyle1 = 1
        Me.xtbPercent.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbPercent.DataType = CType(5, xtb.xtb.eDataType)
        Me.xtbPercent.DateMask = "dd/mm/yyyy"
        Me.xtbPercent.DecimalPlaces = CType(0, Short)
        Me.xtbPercent.DefaultText = ""
        Me.xtbPercent.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPercent.Editable = True
        Me.xtbPercent.FieldName = ""
        Me.xtbPercent.ForeColor = System.Drawing.Color.Gray
        Me.xtbPercent.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPercent.Location = New System.Drawing.Point(10, 21)
        Me.xtbPercent.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPercent.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPercent.MaintainState = True
        Me.xtbPercent.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPercent.Name = "xtbPercent"
        Me.xtbPercent.Persist = False
        Me.xtbPercent.RangeMax = 0R
        Me.xtbPercent.RangeMin = 0R
        Me.xtbPercent.Required = False
        Me.xtbPercent.SaveData = True
        Me.xtbPercent.Size = New System.Drawing.Size(39, 21)
        Me.xtbPercent.TabIndex = 0
        Me.xtbPercent.TabOnReturnKey = True
        Me.xtbPercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbPercent.ValidData = False
        Me.xtbPercent.ValidKeys = ""
        Me.xtbPercent.ValidKeysData = Nothing
        '
        'btnMaalFodo
        '
        Me.btnMaalFodo.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnMaalFodo.Location = New System.Drawing.Point(274, 12)
        Me.btnMaalFodo.Name = "btnMaalFodo"
        Me.btnMaalFodo.Size = New System.Drawing.Size(108, 22)
        Me.btnMaalFodo.TabIndex = 3
        Me.btnMaalFodo.Text = "Create MaalFodo File"
        Me.btnMaalFodo.UseVisualStyleBackColor = False
        '
        'pgb
        '
        Me.pgb.Location = New System.Drawing.Point(25, 61)
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(213, 10)
        Me.pgb.Step = 2
        Me.pgb.TabIndex = 4
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnClose.Location = New System.Drawing.Point(274, 35)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(108, 22)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'cmbTradeTime
        '
        Me.cmbTradeTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbTradeTime.FormattingEnabled = True
        Me.cmbTradeTime.Location = New System.Drawing.Point(148, 20)
        Me.cmbTradeTime.Name = "cmbTradeTime"
        Me.cmbTradeTime.Size = New System.Drawing.Size(81, 21)
        Me.cmbTradeTime.TabIndex = 2
        '
        'lblPerc
        '
        Me.lblPerc.AutoSize = True
        Me.lblPerc.Location = New System.Drawing.Point(11, 5)
        Me.lblPerc.Name = "lblPerc"
        Me.lblPerc.Size = New System.Drawing.Size(37, 13)
        Me.lblPerc.TabIndex = 6
        Me.lblPerc.Text = "Per %"
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(58, 5)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(34, 13)
        Me.lblClient.TabIndex = 6
        Me.lblClient.Text = "Client"
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(154, 5)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(31, 13)
        Me.lblType.TabIndex = 6
        Me.lblType.Text = "Type"
        '
        'pnlCALLEREN
        '
        Me.pnlCALLEREN.Controls.Add(Me.cmbTradeTime)
        Me.pnlCALLEREN.Controls.Add(Me.lblType)
        Me.pnlCALLEREN.Controls.Add(Me.xtbPercent)
        Me.pnlCALLEREN.Controls.Add(Me.lblClient)
        Me.pnlCALLEREN.Controls.Add(Me.xtbMaalPhodoCreatedby)
        Me.pnlCALLEREN.Controls.Add(Me.lblPerc)
        Me.pnlCALLEREN.Location = New System.Drawing.Point(12, 12)
        Me.pnlCALLEREN.Name = "pnlCALLEREN"
        Me.pnlCALLEREN.Size = New System.Drawing.Size(256, 45)
        Me.pnlCALLEREN.TabIndex = 7
        '
        'pnlElmeVex
        '
        Me.pnlElmeVex.Controls.Add(Me.cmbNbType)
        Me.pnlElmeVex.Controls.Add(Me.lblNbType)
        Me.pnlElmeVex.Controls.Add(Me.cmbSegment)
        Me.pnlElmeVex.Controls.Add(Me.lblSegment)
        Me.pnlElmeVex.Controls.Add(Me.lblPercTo)
        Me.pnlElmeVex.Controls.Add(Me.lblPercFrom)
        Me.pnlElmeVex.Controls.Add(Me.xtbPercTo)
        Me.pnlElmeVex.Controls.Add(Me.xtbPercFrom)
        Me.pnlElmeVex.Location = New System.Drawing.Point(3, 77)
        Me.pnlElmeVex.Name = "pnlElmeVex"
        Me.pnlElmeVex.Size = New System.Drawing.Size(265, 51)
        Me.pnlElmeVex.TabIndex = 7
        '
        'cmbNbType
        '
        Me.cmbNbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNbType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbNbType.FormattingEnabled = True
        Me.cmbNbType.Location = New System.Drawing.Point(3, 20)
        Me.cmbNbType.Name = "cmbNbType"
        Me.cmbNbType.Size = New System.Drawing.Size(81, 21)
        Me.cmbNbType.TabIndex = 2
        '
        'lblNbType
        '
        Me.lblNbType.AutoSize = True
        Me.lblNbType.Location = New System.Drawing.Point(3, 5)
        Me.lblNbType.Name = "lblNbType"
        Me.lblNbType.Size = New System.Drawing.Size(31, 13)
        Me.lblNbType.TabIndex = 6
        Me.lblNbType.Text = "Type"
        '
        'cmbSegment
        '
        Me.cmbSegment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbSegment.FormattingEnabled = True
        Me.cmbSegment.Location = New System.Drawing.Point(177, 20)
        Me.cmbSegment.Name = "cmbSegment"
        Me.cmbSegment.Size = New System.Drawing.Size(81, 21)
        Me.cmbSegment.TabIndex = 2
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Location = New System.Drawing.Point(180, 5)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(49, 13)
        Me.lblSegment.TabIndex = 6
        Me.lblSegment.Text = "Segment"
        '
        'lblPercTo
        '
        Me.lblPercTo.AutoSize = True
        Me.lblPercTo.Location = New System.Drawing.Point(137, 5)
        Me.lblPercTo.Name = "lblPercTo"
        Me.lblPercTo.Size = New System.Drawing.Size(33, 13)
        Me.lblPercTo.TabIndex = 6
        Me.lblPercTo.Text = "% To"
        '
        'lblPercFrom
        '
        Me.lblPercFrom.AutoSize = True
        Me.lblPercFrom.Location = New System.Drawing.Point(87, 5)
        Me.lblPercFrom.Name = "lblPercFrom"
        Me.lblPercFrom.Size = New System.Drawing.Size(45, 13)
        Me.lblPercFrom.TabIndex = 6
        Me.lblPercFrom.Text = "% From"
        '
        'xtbPercTo
        '
        Me.xtbPercTo.Alignment = 0
        Me.xtbPercTo.AllowNegative = False
        Me.xtbPercTo.AllowSpaces = False
        Me.xtbPercTo.AllowSplChars = False
        Me.xtbPercTo.Appearance = 0
        Me.xtbPercTo.AssocCtl = ""
        Me.xtbPercTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPercTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbPercTo.BorderStyle1 = 1
        Me.xtbPercTo.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbPercTo.DataType = CType(4, xtb.xtb.eDataType)
        Me.xtbPercTo.DateMask = "dd/mm/yyyy"
        Me.xtbPercTo.DecimalPlaces = CType(0, Short)
        Me.xtbPercTo.DefaultText = ""
        Me.xtbPercTo.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPercTo.Editable = True
        Me.xtbPercTo.Enabled = False
        Me.xtbPercTo.FieldName = ""
        Me.xtbPercTo.ForeColor = System.Drawing.Color.Gray
        Me.xtbPercTo.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPercTo.Location = New System.Drawing.Point(133, 20)
        Me.xtbPercTo.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPercTo.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPercTo.MaintainState = True
        Me.xtbPercTo.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPercTo.Name = "xtbPercTo"
        Me.xtbPercTo.Persist = False
        Me.xtbPercTo.RangeMax = 0R
        Me.xtbPercTo.RangeMin = 0R
        Me.xtbPercTo.Required = False
        Me.xtbPercTo.SaveData = True
        Me.xtbPercTo.Size = New System.Drawing.Size(39, 21)
        Me.xtbPercTo.TabIndex = 1
        Me.xtbPercTo.TabOnReturnKey = True
        Me.xtbPercTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbPercTo.ValidData = False
        Me.xtbPercTo.ValidKeys = ""
        Me.xtbPercTo.ValidKeysData = Nothing
        '
        'xtbPercFrom
        '
        Me.xtbPercFrom.Alignment = 0
        Me.xtbPercFrom.AllowNegative = False
        Me.xtbPercFrom.AllowSpaces = False
        Me.xtbPercFrom.AllowSplChars = False
        Me.xtbPercFrom.Appearance = 0
        Me.xtbPercFrom.AssocCtl = ""
        Me.xtbPercFrom.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPercFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbPercFrom.BorderStyle1 = 1
        Me.xtbPercFrom.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbPercFrom.DataType = CType(4, xtb.xtb.eDataType)
        Me.xtbPercFrom.DateMask = "dd/mm/yyyy"
        Me.xtbPercFrom.DecimalPlaces = CType(0, Short)
        Me.xtbPercFrom.DefaultText = ""
        Me.xtbPercFrom.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPercFrom.Editable = True
        Me.xtbPercFrom.Enabled = False
        Me.xtbPercFrom.FieldName = ""
        Me.xtbPercFrom.ForeColor = System.Drawing.Color.Gray
        Me.xtbPercFrom.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPercFrom.Location = New System.Drawing.Point(89, 20)
        Me.xtbPercFrom.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPercFrom.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPercFrom.MaintainState = True
        Me.xtbPercFrom.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPercFrom.Name = "xtbPercFrom"
        Me.xtbPercFrom.Persist = False
        Me.xtbPercFrom.RangeMax = 0R
        Me.xtbPercFrom.RangeMin = 0R
        Me.xtbPercFrom.Required = False
        Me.xtbPercFrom.SaveData = True
        Me.xtbPercFrom.Size = New System.Drawing.Size(39, 21)
        Me.xtbPercFrom.TabIndex = 1
        Me.xtbPercFrom.TabOnReturnKey = True
        Me.xtbPercFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbPercFrom.ValidData = False
        Me.xtbPercFrom.ValidKeys = ""
        Me.xtbPercFrom.ValidKeysData = Nothing
        '
        'frmCreateMaalFodo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(384, 73)
        Me.Controls.Add(Me.pnlElmeVex)
        Me.Controls.Add(Me.pnlCALLEREN)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnMaalFodo)
        Me.Controls.Add(Me.pgb)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateMaalFodo"
        Me.Text = "Create MaalFodo File"
        Me.pnlCALLEREN.ResumeLayout(False)
        Me.pnlCALLEREN.PerformLayout()
        Me.pnlElmeVex.ResumeLayout(False)
        Me.pnlElmeVex.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents xtbMaalPhodoCreatedby As xtb.xtb
    Friend WithEvents xtbPercent As xtb.xtb
    Friend WithEvents btnMaalFodo As System.Windows.Forms.Button
    Friend WithEvents pgb As System.Windows.Forms.ProgressBar
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cmbTradeTime As System.Windows.Forms.ComboBox
    Friend WithEvents lblPerc As System.Windows.Forms.Label
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents pnlCALLEREN As System.Windows.Forms.Panel
    Friend WithEvents pnlElmeVex As System.Windows.Forms.Panel
    Friend WithEvents cmbSegment As System.Windows.Forms.ComboBox
    Friend WithEvents lblSegment As System.Windows.Forms.Label
    Friend WithEvents lblPercTo As System.Windows.Forms.Label
    Friend WithEvents lblPercFrom As System.Windows.Forms.Label
    Friend WithEvents xtbPercTo As xtb.xtb
    Friend WithEvents xtbPercFrom As xtb.xtb
    Friend WithEvents cmbNbType As System.Windows.Forms.ComboBox
    Friend WithEvents lblNbType As System.Windows.Forms.Label
End Class
