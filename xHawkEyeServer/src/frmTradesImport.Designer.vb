<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradesImport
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.xtbFileName = New xtb.xtb(Me.components)
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnStartReading = New System.Windows.Forms.Button()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblTrades = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnPause = New System.Windows.Forms.Button()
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
        Me.xtbFileName.Alignment = xtb.xtb.eAlignment.LeftJustify
        Me.xtbFileName.AllowNegative = False
        Me.xtbFileName.AllowSpaces = True
        Me.xtbFileName.AllowSplChars = False
        Me.xtbFileName.Appearance = xtb.xtb.eAppearance.Flat
        Me.xtbFileName.AssocCtl = ""
        Me.xtbFileName.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.BorderStyle1 = xtb.xtb.eBorderStyle.BorderSunken
        Me.xtbFileName.CaseType = xtb.xtb.eCaseType.NoCaps
        Me.xtbFileName.DataType = xtb.xtb.eDataType.CharacterData
        Me.xtbFileName.DateMask = "dd/mm/yyyy"
        Me.xtbFileName.DecimalPlaces = CType(2, Short)
        Me.xtbFileName.DefaultText = ""
        Me.xtbFileName.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFileName.Editable = True
        Me.xtbFileName.FieldName = ""
        Me.xtbFileName.ForeColor = System.Drawing.Color.Gray
        Me.xtbFileName.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.Location = New System.Drawing.Point(12, 25)
        Me.xtbFileName.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFileName.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.MaintainState = True
        Me.xtbFileName.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.Name = "xtbFileName"
        Me.xtbFileName.Persist = False
        Me.xtbFileName.RangeMax = 0.0R
        Me.xtbFileName.RangeMin = 0.0R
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
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnStartReading
        '
        Me.btnStartReading.Location = New System.Drawing.Point(260, 55)
        Me.btnStartReading.Name = "btnStartReading"
        Me.btnStartReading.Size = New System.Drawing.Size(83, 23)
        Me.btnStartReading.TabIndex = 5
        Me.btnStartReading.Text = "Start Reading"
        Me.btnStartReading.UseVisualStyleBackColor = True
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(85, 60)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(46, 13)
        Me.lblCount.TabIndex = 4
        Me.lblCount.Text = "lblCount"
        '
        'lblTrades
        '
        Me.lblTrades.AutoSize = True
        Me.lblTrades.Location = New System.Drawing.Point(12, 60)
        Me.lblTrades.Name = "lblTrades"
        Me.lblTrades.Size = New System.Drawing.Size(67, 13)
        Me.lblTrades.TabIndex = 3
        Me.lblTrades.Text = "Total Trades"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 78)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(66, 13)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "Read Status"
        '
        'btnPause
        '
        Me.btnPause.Location = New System.Drawing.Point(171, 55)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(83, 23)
        Me.btnPause.TabIndex = 7
        Me.btnPause.Text = "Pause"
        Me.btnPause.UseVisualStyleBackColor = True
        Me.btnPause.Visible = False
        '
        'frmTradesImport
        '
        Me.AcceptButton = Me.btnStartReading
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(427, 100)
        Me.Controls.Add(Me.btnPause)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblTrades)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnStartReading)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.xtbFileName)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmTradesImport"
        Me.Text = "TradesImport Wizard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents xtbFileName As xtb.xtb
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnStartReading As System.Windows.Forms.Button
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblTrades As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnPause As System.Windows.Forms.Button

End Class
