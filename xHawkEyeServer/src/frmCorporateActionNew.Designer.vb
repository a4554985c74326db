<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorporateActionNew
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
        Me.lblUnderlying = New System.Windows.Forms.Label
        Me.cmbUnderlying = New System.Windows.Forms.ComboBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.xtbadjFctr = New xtb.xtb(Me.components)
        Me.lblAdjstFact = New System.Windows.Forms.Label
        Me.LblCorpActnType = New System.Windows.Forms.Label
        Me.CmbCorpActnType = New System.Windows.Forms.ComboBox
        Me.btnProcess = New System.Windows.Forms.Button
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.grdDetails = New DevExpress.XtraGrid.Views.Grid.GridView
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblUnderlying
        '
        Me.lblUnderlying.AutoSize = True
        Me.lblUnderlying.Location = New System.Drawing.Point(12, 9)
        Me.lblUnderlying.Name = "lblUnderlying"
        Me.lblUnderlying.Size = New System.Drawing.Size(64, 13)
        Me.lblUnderlying.TabIndex = 1
        Me.lblUnderlying.Text = "Select Scrip"
        '
        'cmbUnderlying
        '
        Me.cmbUnderlying.FormattingEnabled = True
        Me.cmbUnderlying.Location = New System.Drawing.Point(131, 9)
        Me.cmbUnderlying.Name = "cmbUnderlying"
        Me.cmbUnderlying.Size = New System.Drawing.Size(121, 21)
        Me.cmbUnderlying.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(258, 74)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(56, 23)
        Me.btnUpdate.TabIndex = 3
        Me.btnUpdate.Text = "Add"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(382, 74)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'xtbadjFctr
        '
        Me.xtbadjFctr.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.xtbadjFctr.AllowNegative = False
        Me.xtbadjFctr.AllowSpaces = False
        Me.xtbadjFctr.AllowSplChars = False
        Me.xtbadjFctr.Appearance = System.Windows.Forms.TextBoxAppearance.Normal
        Me.xtbadjFctr.AssocCtl = ""
        Me.xtbadjFctr.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbadjFctr.BorderStyle1 = xtb.xtb.eBorderType.FixedSingle
        Me.xtbadjFctr.CaseType = xtb.xtb.eCaseType.None
        Me.xtbadjFctr.DataType = xtb.xtb.eDataType.Num2dcplDec
        Me.xtbadjFctr.DateMask = ""
        Me.xtbadjFctr.DecimalPlaces = CType(6, Short)
        Me.xtbadjFctr.DefaultText = ""
        Me.xtbadjFctr.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbadjFctr.Editable = False
        Me.xtbadjFctr.FieldName = ""
        Me.xtbadjFctr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbadjFctr.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbadjFctr.Location = New System.Drawing.Point(131, 74)
        Me.xtbadjFctr.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbadjFctr.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbadjFctr.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbadjFctr.MaintainState = True
        Me.xtbadjFctr.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbadjFctr.Name = "xtbadjFctr"
        Me.xtbadjFctr.Persist = False
        Me.xtbadjFctr.RangeMax = 0
        Me.xtbadjFctr.RangeMin = 0
        Me.xtbadjFctr.Required = False
        Me.xtbadjFctr.SaveData = True
        Me.xtbadjFctr.Size = New System.Drawing.Size(121, 20)
        Me.xtbadjFctr.TabIndex = 2
        Me.xtbadjFctr.TabOnReturnKey = True
        Me.xtbadjFctr.Tag = "bonus"
        Me.xtbadjFctr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbadjFctr.ValidData = True
        Me.xtbadjFctr.ValidKeys = ""
        Me.xtbadjFctr.ValidKeysData = Nothing
        '
        'lblAdjstFact
        '
        Me.lblAdjstFact.AutoSize = True
        Me.lblAdjstFact.Location = New System.Drawing.Point(12, 79)
        Me.lblAdjstFact.Name = "lblAdjstFact"
        Me.lblAdjstFact.Size = New System.Drawing.Size(92, 13)
        Me.lblAdjstFact.TabIndex = 3
        Me.lblAdjstFact.Text = "Adjustment Factor"
        '
        'LblCorpActnType
        '
        Me.LblCorpActnType.AutoSize = True
        Me.LblCorpActnType.Location = New System.Drawing.Point(12, 42)
        Me.LblCorpActnType.Name = "LblCorpActnType"
        Me.LblCorpActnType.Size = New System.Drawing.Size(113, 13)
        Me.LblCorpActnType.TabIndex = 25
        Me.LblCorpActnType.Text = "Corporate Action Type"
        '
        'CmbCorpActnType
        '
        Me.CmbCorpActnType.FormattingEnabled = True
        Me.CmbCorpActnType.Items.AddRange(New Object() {"Split", "Bonus", "RightIssue", "Cosollidate"})
        Me.CmbCorpActnType.Location = New System.Drawing.Point(131, 39)
        Me.CmbCorpActnType.Name = "CmbCorpActnType"
        Me.CmbCorpActnType.Size = New System.Drawing.Size(121, 21)
        Me.CmbCorpActnType.TabIndex = 1
        '
        'btnProcess
        '
        Me.btnProcess.Enabled = False
        Me.btnProcess.Location = New System.Drawing.Point(320, 74)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(56, 23)
        Me.btnProcess.TabIndex = 4
        Me.btnProcess.Text = "Process"
        Me.btnProcess.UseVisualStyleBackColor = True
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(1, 103)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(463, 298)
        Me.GridControl1.TabIndex = 26
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.grdDetails})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'grdDetails
        '
        Me.grdDetails.GridControl = Me.GridControl1
        Me.grdDetails.Name = "grdDetails"
        '
        'frmCorporateActionNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(465, 403)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.btnProcess)
        Me.Controls.Add(Me.CmbCorpActnType)
        Me.Controls.Add(Me.LblCorpActnType)
        Me.Controls.Add(Me.xtbadjFctr)
        Me.Controls.Add(Me.lblUnderlying)
        Me.Controls.Add(Me.lblAdjstFact)
        Me.Controls.Add(Me.cmbUnderlying)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCorporateActionNew"
        Me.Text = "Corporate Action New"
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblUnderlying As System.Windows.Forms.Label
    Friend WithEvents cmbUnderlying As System.Windows.Forms.ComboBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblAdjstFact As System.Windows.Forms.Label
    Friend WithEvents xtbadjFctr As xtb.xtb
    Friend WithEvents LblCorpActnType As System.Windows.Forms.Label
    Friend WithEvents CmbCorpActnType As System.Windows.Forms.ComboBox
    Friend WithEvents btnProcess As System.Windows.Forms.Button
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents grdDetails As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
End Class
