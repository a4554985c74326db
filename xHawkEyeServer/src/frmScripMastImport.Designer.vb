<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScripMastImport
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.xtbFileName = New xtb.xtb(Me.components)
        Me.btnOpenFile = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnImport = New System.Windows.Forms.Button
        Me.pgb = New System.Windows.Forms.ProgressBar
        Me.tmrNCDEX = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDGCX = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMCX = New System.Windows.Forms.Timer(Me.components)
        Me.tmrBSE = New System.Windows.Forms.Timer(Me.components)
        Me.xtbInterval = New xtb.xtb(Me.components)
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.lblinterval = New System.Windows.Forms.Label
        Me.tmrMCXSX = New System.Windows.Forms.Timer(Me.components)
        Me.tmrNSEFNO = New System.Windows.Forms.Timer(Me.components)
        Me.tmrNSESX = New System.Windows.Forms.Timer(Me.components)
        Me.chkECO = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "NSE Cash Trade File"
        '
        'xtbFileName
        '
        Me.xtbFileName.Alignment = xtb.xtb.txtAlignment.Left
        Me.xtbFileName.AllowDefaultDate = True
        Me.xtbFileName.AllowNegative = False
        Me.xtbFileName.AllowSpaces = True
        Me.xtbFileName.AllowSplChars = False
        Me.xtbFileName.Appearance = xtb.xtb.eAppearance.NoBorder
        Me.xtbFileName.AssocCtl = ""
        Me.xtbFileName.AutoCorrectDates = True
        Me.xtbFileName.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.BorderStyle1 = xtb.xtb.eBorderStyle.Adjustable
        Me.xtbFileName.CaseType = xtb.xtb.eCaseType.Any
        Me.xtbFileName.DataType = xtb.xtb.eDataType.S
        Me.xtbFileName.DateMask = "dd/mm/yyyy"
        Me.xtbFileName.DecimalPlaces = CType(2, Short)
        Me.xtbFileName.DefaultText = ""
        Me.xtbFileName.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFileName.Editable = True
        Me.xtbFileName.FieldName = ""
        Me.xtbFileName.ForeColor = System.Drawing.Color.Gray
        Me.xtbFileName.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.InlineLabel = ""
        Me.xtbFileName.Location = New System.Drawing.Point(12, 25)
        Me.xtbFileName.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFileName.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.MaintainState = True
        Me.xtbFileName.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.Name = "xtbFileName"
        Me.xtbFileName.Persist = False
        Me.xtbFileName.RangeMax = 0
        Me.xtbFileName.RangeMin = 0
        Me.xtbFileName.Required = False
        Me.xtbFileName.SaveData = True
        Me.xtbFileName.Size = New System.Drawing.Size(378, 21)
        Me.xtbFileName.TabIndex = 1
        Me.xtbFileName.TabOnReturnKey = True
        Me.xtbFileName.ValidData = True
        Me.xtbFileName.ValidKeys = ""
        Me.xtbFileName.ValidKeysData = Nothing
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenFile.Location = New System.Drawing.Point(394, 25)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(24, 21)
        Me.btnOpenFile.TabIndex = 2
        Me.btnOpenFile.Text = "..."
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(343, 55)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(9, 60)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(38, 13)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "Status"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(267, 55)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'pgb
        '
        Me.pgb.Location = New System.Drawing.Point(12, 75)
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(239, 10)
        Me.pgb.TabIndex = 6
        Me.pgb.Visible = False
        '
        'tmrNCDEX
        '
        Me.tmrNCDEX.Interval = 10000
        '
        'tmrDGCX
        '
        Me.tmrDGCX.Interval = 10000
        '
        'tmrMCX
        '
        Me.tmrMCX.Interval = 10000
        '
        'tmrBSE
        '
        Me.tmrBSE.Interval = 10000
        '
        'xtbInterval
        '
        Me.xtbInterval.Alignment = xtb.xtb.txtAlignment.Left
        Me.xtbInterval.AllowDefaultDate = True
        Me.xtbInterval.AllowNegative = False
        Me.xtbInterval.AllowSpaces = False
        Me.xtbInterval.AllowSplChars = False
        Me.xtbInterval.Appearance = xtb.xtb.eAppearance.NoBorder
        Me.xtbInterval.AssocCtl = ""
        Me.xtbInterval.AutoCorrectDates = True
        Me.xtbInterval.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbInterval.BorderStyle1 = xtb.xtb.eBorderStyle.Adjustable
        Me.xtbInterval.CaseType = xtb.xtb.eCaseType.Any
        Me.xtbInterval.DataType = xtb.xtb.eDataType.I
        Me.xtbInterval.DateMask = "dd/mm/yyyy"
        Me.xtbInterval.DecimalPlaces = CType(0, Short)
        Me.xtbInterval.DefaultText = ""
        Me.xtbInterval.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbInterval.Editable = True
        Me.xtbInterval.FieldName = ""
        Me.xtbInterval.ForeColor = System.Drawing.Color.Gray
        Me.xtbInterval.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbInterval.InlineLabel = ""
        Me.xtbInterval.Location = New System.Drawing.Point(451, 25)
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
        Me.xtbInterval.TabIndex = 7
        Me.xtbInterval.TabOnReturnKey = True
        Me.xtbInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbInterval.ValidData = True
        Me.xtbInterval.ValidKeys = ""
        Me.xtbInterval.ValidKeysData = Nothing
        Me.xtbInterval.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(425, 55)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(59, 23)
        Me.btnUpdate.TabIndex = 4
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'lblinterval
        '
        Me.lblinterval.AutoSize = True
        Me.lblinterval.Location = New System.Drawing.Point(422, 29)
        Me.lblinterval.Name = "lblinterval"
        Me.lblinterval.Size = New System.Drawing.Size(29, 13)
        Me.lblinterval.TabIndex = 8
        Me.lblinterval.Text = "Time"
        '
        'tmrMCXSX
        '
        Me.tmrMCXSX.Interval = 10000
        '
        'tmrNSEFNO
        '
        Me.tmrNSEFNO.Interval = 10000
        '
        'tmrNSESX
        '
        Me.tmrNSESX.Interval = 10000
        '
        'chkECO
        '
        Me.chkECO.AutoSize = True
        Me.chkECO.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkECO.Location = New System.Drawing.Point(489, 27)
        Me.chkECO.Name = "chkECO"
        Me.chkECO.Size = New System.Drawing.Size(47, 17)
        Me.chkECO.TabIndex = 49
        Me.chkECO.Text = "ECO"
        Me.chkECO.UseVisualStyleBackColor = True
        Me.chkECO.Visible = False
        '
        'frmScripMastImport
        '
        Me.AcceptButton = Me.btnImport
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(546, 89)
        Me.Controls.Add(Me.chkECO)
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
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frmScripMastImport"
        Me.Text = "ScripMast Import Wizard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents xtbFileName As xtb.xtb
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents pgb As System.Windows.Forms.ProgressBar

    Friend WithEvents tmrNCDEX As System.Windows.Forms.Timer
    Friend WithEvents tmrMCX As System.Windows.Forms.Timer
    Friend WithEvents tmrBSE As System.Windows.Forms.Timer
    Friend WithEvents tmrDGCX As System.Windows.Forms.Timer
    Friend WithEvents xtbInterval As xtb.xtb
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents lblinterval As System.Windows.Forms.Label
    Friend WithEvents tmrMCXSX As System.Windows.Forms.Timer
    Friend WithEvents tmrNSEFNO As System.Windows.Forms.Timer
    Friend WithEvents tmrNSESX As System.Windows.Forms.Timer
    Friend WithEvents chkECO As System.Windows.Forms.CheckBox
    Friend WithEvents tmrNSEComm As System.Windows.Forms.Timer
    Friend WithEvents tmrBSEComm As System.Windows.Forms.Timer

End Class
