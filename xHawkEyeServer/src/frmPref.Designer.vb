<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPref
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPref))
        Me.grpRefresh = New System.Windows.Forms.GroupBox()
        Me.Xtb1 = New xtb.xtb(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.xtbTrdImport = New xtb.xtb(Me.components)
        Me.lblTrdImport = New System.Windows.Forms.Label()
        Me.grpAlerts = New System.Windows.Forms.GroupBox()
        Me.cfgRiskAlert = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpRefresh.SuspendLayout()
        Me.grpAlerts.SuspendLayout()
        CType(Me.cfgRiskAlert, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpRefresh
        '
        Me.grpRefresh.Controls.Add(Me.Xtb1)
        Me.grpRefresh.Controls.Add(Me.Label1)
        Me.grpRefresh.Controls.Add(Me.xtbTrdImport)
        Me.grpRefresh.Controls.Add(Me.lblTrdImport)
        Me.grpRefresh.Location = New System.Drawing.Point(10, 139)
        Me.grpRefresh.Name = "grpRefresh"
        Me.grpRefresh.Size = New System.Drawing.Size(251, 74)
        Me.grpRefresh.TabIndex = 0
        Me.grpRefresh.TabStop = False
        Me.grpRefresh.Text = "Refresh [in minutes]"
        '
        'Xtb1
        '
        Me.Xtb1.Alignment = 0
        Me.Xtb1.AllowNegative = False
        Me.Xtb1.AllowSpaces = True
        Me.Xtb1.AllowSplChars = False
        Me.Xtb1.Appearance = 0
        Me.Xtb1.AssocCtl = ""
        Me.Xtb1.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.Xtb1.BorderStyle1 = 1
        Me.Xtb1.CaseType = xtb.xtb.eCaseType.Normal
        Me.Xtb1.DataType = xtb.xtb.eDataType.Text
        Me.Xtb1.DateMask = "dd/mm/yyyy"
        Me.Xtb1.DecimalPlaces = CType(2, Short)
        Me.Xtb1.DefaultText = ""
        Me.Xtb1.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Xtb1.Editable = True
        Me.Xtb1.FieldName = ""
        Me.Xtb1.ForeColor = System.Drawing.Color.Gray
        Me.Xtb1.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Xtb1.Location = New System.Drawing.Point(170, 42)
        Me.Xtb1.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.Xtb1.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Xtb1.MaintainState = True
        Me.Xtb1.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.Xtb1.Name = "Xtb1"
        Me.Xtb1.Persist = False
        Me.Xtb1.RangeMax = 0R
        Me.Xtb1.RangeMin = 0R
        Me.Xtb1.Required = False
        Me.Xtb1.SaveData = True
        Me.Xtb1.Size = New System.Drawing.Size(29, 21)
        Me.Xtb1.TabIndex = 1
        Me.Xtb1.TabOnReturnKey = True
        Me.Xtb1.ValidData = False
        Me.Xtb1.ValidKeys = ""
        Me.Xtb1.ValidKeysData = Nothing
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(38, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Margin Report Refresh"
        '
        'xtbTrdImport
        '
        Me.xtbTrdImport.Alignment = 0
        Me.xtbTrdImport.AllowNegative = False
        Me.xtbTrdImport.AllowSpaces = True
        Me.xtbTrdImport.AllowSplChars = False
        Me.xtbTrdImport.Appearance = 0
        Me.xtbTrdImport.AssocCtl = ""
        Me.xtbTrdImport.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbTrdImport.BorderStyle1 = 1
        Me.xtbTrdImport.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbTrdImport.DataType = xtb.xtb.eDataType.Text
        Me.xtbTrdImport.DateMask = "dd/mm/yyyy"
        Me.xtbTrdImport.DecimalPlaces = CType(2, Short)
        Me.xtbTrdImport.DefaultText = ""
        Me.xtbTrdImport.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbTrdImport.Editable = True
        Me.xtbTrdImport.FieldName = ""
        Me.xtbTrdImport.ForeColor = System.Drawing.Color.Gray
        Me.xtbTrdImport.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbTrdImport.Location = New System.Drawing.Point(170, 15)
        Me.xtbTrdImport.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbTrdImport.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbTrdImport.MaintainState = True
        Me.xtbTrdImport.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbTrdImport.Name = "xtbTrdImport"
        Me.xtbTrdImport.Persist = False
        Me.xtbTrdImport.RangeMax = 0R
        Me.xtbTrdImport.RangeMin = 0R
        Me.xtbTrdImport.Required = False
        Me.xtbTrdImport.SaveData = True
        Me.xtbTrdImport.Size = New System.Drawing.Size(29, 21)
        Me.xtbTrdImport.TabIndex = 1
        Me.xtbTrdImport.TabOnReturnKey = True
        Me.xtbTrdImport.ValidData = False
        Me.xtbTrdImport.ValidKeys = ""
        Me.xtbTrdImport.ValidKeysData = Nothing
        '
        'lblTrdImport
        '
        Me.lblTrdImport.AutoSize = True
        Me.lblTrdImport.Location = New System.Drawing.Point(38, 18)
        Me.lblTrdImport.Name = "lblTrdImport"
        Me.lblTrdImport.Size = New System.Drawing.Size(75, 13)
        Me.lblTrdImport.TabIndex = 0
        Me.lblTrdImport.Text = "Trades Import"
        '
        'grpAlerts
        '
        Me.grpAlerts.Controls.Add(Me.cfgRiskAlert)
        Me.grpAlerts.Location = New System.Drawing.Point(10, 10)
        Me.grpAlerts.Name = "grpAlerts"
        Me.grpAlerts.Size = New System.Drawing.Size(251, 119)
        Me.grpAlerts.TabIndex = 1
        Me.grpAlerts.TabStop = False
        Me.grpAlerts.Text = "Risk Alert"
        '
        'cfgRiskAlert
        '
        Me.cfgRiskAlert.BackColor = System.Drawing.Color.Azure
        Me.cfgRiskAlert.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgRiskAlert.ColumnInfo = resources.GetString("cfgRiskAlert.ColumnInfo")
        Me.cfgRiskAlert.Location = New System.Drawing.Point(8, 19)
        Me.cfgRiskAlert.Name = "cfgRiskAlert"
        Me.cfgRiskAlert.Rows.Count = 5
        Me.cfgRiskAlert.Rows.DefaultSize = 18
        Me.cfgRiskAlert.Size = New System.Drawing.Size(236, 92)
        Me.cfgRiskAlert.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgRiskAlert.Styles"))
        Me.cfgRiskAlert.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(186, 220)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(111, 220)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmPref
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(270, 249)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpAlerts)
        Me.Controls.Add(Me.grpRefresh)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPref"
        Me.Text = "  Preferences"
        Me.grpRefresh.ResumeLayout(False)
        Me.grpRefresh.PerformLayout()
        Me.grpAlerts.ResumeLayout(False)
        CType(Me.cfgRiskAlert, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpRefresh As System.Windows.Forms.GroupBox
    Friend WithEvents xtbTrdImport As xtb.xtb
    Friend WithEvents lblTrdImport As System.Windows.Forms.Label
    Friend WithEvents Xtb1 As xtb.xtb
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpAlerts As System.Windows.Forms.GroupBox
    Friend WithEvents cfgRiskAlert As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
