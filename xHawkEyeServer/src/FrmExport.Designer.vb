<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExport
    Inherits DevExpress.XtraEditors.XtraForm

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
        Me.lblinterval = New System.Windows.Forms.Label()
        Me.xtbInterval = New xtb.xtb(Me.components)
        Me.pgb = New System.Windows.Forms.ProgressBar()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.xtbFileName = New xtb.xtb(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tmrMCX = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblinterval
        '
        Me.lblinterval.AutoSize = True
        Me.lblinterval.Location = New System.Drawing.Point(418, 31)
        Me.lblinterval.Name = "lblinterval"
        Me.lblinterval.Size = New System.Drawing.Size(29, 13)
        Me.lblinterval.TabIndex = 18
        Me.lblinterval.Text = "Time"
        '
        'xtbInterval
        '
        Me.xtbInterval.Alignment = 0
        Me.xtbInterval.AllowNegative = False
        Me.xtbInterval.AllowSpaces = False
        Me.xtbInterval.AllowSplChars = False
        Me.xtbInterval.Appearance = 0
        Me.xtbInterval.AssocCtl = ""
        Me.xtbInterval.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbInterval.BorderStyle1 = 1
        Me.xtbInterval.CaseType = xtb.xtb.eCaseType.None
        Me.xtbInterval.DataType = xtb.xtb.eDataType.IntegerType
        Me.xtbInterval.DateMask = "dd/mm/yyyy"
        Me.xtbInterval.DecimalPlaces = CType(0, Short)
        Me.xtbInterval.DefaultText = ""
        Me.xtbInterval.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbInterval.Editable = True
        Me.xtbInterval.FieldName = ""
        Me.xtbInterval.ForeColor = System.Drawing.Color.Gray
        Me.xtbInterval.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbInterval.Location = New System.Drawing.Point(447, 27)
        Me.xtbInterval.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbInterval.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbInterval.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbInterval.MaintainState = True
        Me.xtbInterval.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbInterval.Name = "xtbInterval"
        Me.xtbInterval.Persist = False
        Me.xtbInterval.RangeMax = 10.0R
        Me.xtbInterval.RangeMin = 1.0R
        Me.xtbInterval.Required = True
        Me.xtbInterval.SaveData = True
        Me.xtbInterval.Size = New System.Drawing.Size(30, 21)
        Me.xtbInterval.TabIndex = 17
        Me.xtbInterval.TabOnReturnKey = True
        Me.xtbInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbInterval.ValidData = True
        Me.xtbInterval.ValidKeys = ""
        Me.xtbInterval.ValidKeysData = Nothing
        '
        'pgb
        '
        Me.pgb.Location = New System.Drawing.Point(8, 65)
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(239, 10)
        Me.pgb.TabIndex = 16
        Me.pgb.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(421, 57)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(59, 23)
        Me.btnUpdate.TabIndex = 14
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(263, 49)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 13
        Me.btnImport.Text = "Export"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(5, 50)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(38, 13)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "Status"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(339, 49)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 15
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenFile.Location = New System.Drawing.Point(390, 19)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(24, 21)
        Me.btnOpenFile.TabIndex = 11
        Me.btnOpenFile.Text = "..."
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'xtbFileName
        '
        Me.xtbFileName.Alignment = 0
        Me.xtbFileName.AllowNegative = False
        Me.xtbFileName.AllowSpaces = True
        Me.xtbFileName.AllowSplChars = False
        Me.xtbFileName.Appearance = 0
        Me.xtbFileName.AssocCtl = ""
        Me.xtbFileName.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.BorderStyle1 = 1
        Me.xtbFileName.CaseType = xtb.xtb.eCaseType.None
        Me.xtbFileName.DataType = xtb.xtb.eDataType.StringType
        Me.xtbFileName.DateMask = "dd/mm/yyyy"
        Me.xtbFileName.DecimalPlaces = CType(2, Short)
        Me.xtbFileName.DefaultText = ""
        Me.xtbFileName.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFileName.Editable = True
        Me.xtbFileName.FieldName = ""
        Me.xtbFileName.ForeColor = System.Drawing.Color.Gray
        Me.xtbFileName.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.Location = New System.Drawing.Point(8, 19)
        Me.xtbFileName.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFileName.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.MaintainState = True
        Me.xtbFileName.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.Name = "xtbFileName"
        Me.xtbFileName.Persist = False
        Me.xtbFileName.RangeMax = 0R
        Me.xtbFileName.RangeMin = 0R
        Me.xtbFileName.Required = False
        Me.xtbFileName.SaveData = True
        Me.xtbFileName.Size = New System.Drawing.Size(378, 21)
        Me.xtbFileName.TabIndex = 10
        Me.xtbFileName.TabOnReturnKey = True
        Me.xtbFileName.ValidData = True
        Me.xtbFileName.ValidKeys = ""
        Me.xtbFileName.ValidKeysData = Nothing
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "NSE Cash Trade File"
        '
        'tmrMCX
        '
        Me.tmrMCX.Interval = 10000
        '
        'FrmExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 79)
        Me.Controls.Add(Me.lblinterval)
        Me.Controls.Add(Me.xtbInterval)
        Me.Controls.Add(Me.pgb)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.xtbFileName)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Name = "FrmExport"
        Me.Text = "FrmExport"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblinterval As System.Windows.Forms.Label
    Friend WithEvents xtbInterval As xtb.xtb
    Friend WithEvents pgb As System.Windows.Forms.ProgressBar
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents xtbFileName As xtb.xtb
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tmrMCX As System.Windows.Forms.Timer
End Class
