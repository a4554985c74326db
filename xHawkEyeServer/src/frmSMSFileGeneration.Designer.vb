<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMSFileGeneration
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
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnStop = New System.Windows.Forms.Button
        Me.ccbSegments = New CheckComboBoxTest.CheckedComboBox
        Me.btnFilePath = New System.Windows.Forms.Button
        Me.xtbFilePath = New xtb.xtb(Me.components)
        Me.lblSegment = New System.Windows.Forms.Label
        Me.lblPath = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.XtbHr = New xtb.xtb(Me.components)
        Me.XtbMin = New xtb.xtb(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblRecordsStatus = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnStart
        '
        Me.btnStart.BackColor = System.Drawing.SystemColors.Control
        Me.btnStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStart.ForeColor = System.Drawing.Color.Black
        Me.btnStart.Location = New System.Drawing.Point(281, 98)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(70, 27)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = False
        '
        'btnStop
        '
        Me.btnStop.BackColor = System.Drawing.SystemColors.Control
        Me.btnStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStop.ForeColor = System.Drawing.Color.Black
        Me.btnStop.Location = New System.Drawing.Point(357, 98)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(70, 27)
        Me.btnStop.TabIndex = 1
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = False
        '
        'ccbSegments
        '
        Me.ccbSegments.CheckOnClick = True
        Me.ccbSegments.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ccbSegments.DropDownHeight = 1
        Me.ccbSegments.FormattingEnabled = True
        Me.ccbSegments.IntegralHeight = False
        Me.ccbSegments.Location = New System.Drawing.Point(69, 13)
        Me.ccbSegments.Name = "ccbSegments"
        Me.ccbSegments.Size = New System.Drawing.Size(132, 21)
        Me.ccbSegments.TabIndex = 1
        Me.ccbSegments.ValueSeparator = ", "
        '
        'btnFilePath
        '
        Me.btnFilePath.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFilePath.Location = New System.Drawing.Point(403, 69)
        Me.btnFilePath.Name = "btnFilePath"
        Me.btnFilePath.Size = New System.Drawing.Size(24, 21)
        Me.btnFilePath.TabIndex = 5
        Me.btnFilePath.Text = "..."
        Me.btnFilePath.UseVisualStyleBackColor = True
        '
        'xtbFilePath
        '
        Me.xtbFilePath.Alignment = 0
        Me.xtbFilePath.AllowNegative = False
        Me.xtbFilePath.AllowSpaces = True
        Me.xtbFilePath.AllowSplChars = False
        Me.xtbFilePath.Appearance = 0
        Me.xtbFilePath.AssocCtl = ""
        Me.xtbFilePath.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFilePath.BorderStyle1 = 1
        Me.xtbFilePath.CaseType = xtb.xtb.eCaseType.eMixedCase
        Me.xtbFilePath.DataType = xtb.xtb.eDataType.eString
        Me.xtbFilePath.DateMask = "dd/mm/yyyy"
        Me.xtbFilePath.DecimalPlaces = CType(2, Short)
        Me.xtbFilePath.DefaultText = ""
        Me.xtbFilePath.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFilePath.Editable = True
        Me.xtbFilePath.FieldName = ""
        Me.xtbFilePath.ForeColor = System.Drawing.Color.Gray
        Me.xtbFilePath.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFilePath.Location = New System.Drawing.Point(7, 70)
        Me.xtbFilePath.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFilePath.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFilePath.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFilePath.MaintainState = True
        Me.xtbFilePath.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFilePath.Name = "xtbFilePath"
        Me.xtbFilePath.Persist = False
        Me.xtbFilePath.RangeMax = 0
        Me.xtbFilePath.RangeMin = 0
        Me.xtbFilePath.Required = False
        Me.xtbFilePath.SaveData = True
        Me.xtbFilePath.Size = New System.Drawing.Size(393, 20)
        Me.xtbFilePath.TabIndex = 4
        Me.xtbFilePath.TabOnReturnKey = True
        Me.xtbFilePath.ValidData = True
        Me.xtbFilePath.ValidKeys = ""
        Me.xtbFilePath.ValidKeysData = Nothing
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSegment.Location = New System.Drawing.Point(4, 13)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(49, 13)
        Me.lblSegment.TabIndex = 0
        Me.lblSegment.Text = "Segment"
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPath.Location = New System.Drawing.Point(1, 54)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(69, 13)
        Me.lblPath.TabIndex = 7
        Me.lblPath.Text = " File Path :"
        '
        'Timer1
        '
        '
        'XtbHr
        '
        Me.XtbHr.Alignment = 0
        Me.XtbHr.AllowNegative = False
        Me.XtbHr.AllowSpaces = False
        Me.XtbHr.AllowSplChars = False
        Me.XtbHr.Appearance = 0
        Me.XtbHr.AssocCtl = ""
        Me.XtbHr.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.XtbHr.BorderStyle1 = 1
        Me.XtbHr.CaseType = xtb.xtb.eCaseType.eMixedCase
        Me.XtbHr.DataType = xtb.xtb.eDataType.eLong
        Me.XtbHr.DateMask = "dd/mm/yyyy"
        Me.XtbHr.DecimalPlaces = CType(0, Short)
        Me.XtbHr.DefaultText = "0"
        Me.XtbHr.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.XtbHr.Editable = True
        Me.XtbHr.FieldName = ""
        Me.XtbHr.ForeColor = System.Drawing.Color.Gray
        Me.XtbHr.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbHr.Location = New System.Drawing.Point(37, 17)
        Me.XtbHr.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.XtbHr.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbHr.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbHr.MaintainState = True
        Me.XtbHr.MaxLength = 2
        Me.XtbHr.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.XtbHr.Name = "XtbHr"
        Me.XtbHr.Persist = False
        Me.XtbHr.RangeMax = 0
        Me.XtbHr.RangeMin = 0
        Me.XtbHr.Required = True
        Me.XtbHr.SaveData = True
        Me.XtbHr.Size = New System.Drawing.Size(55, 20)
        Me.XtbHr.TabIndex = 0
        Me.XtbHr.TabOnReturnKey = True
        Me.XtbHr.Text = "0"
        Me.XtbHr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.XtbHr.ValidData = True
        Me.XtbHr.ValidKeys = ""
        Me.XtbHr.ValidKeysData = Nothing
        '
        'XtbMin
        '
        Me.XtbMin.Alignment = 0
        Me.XtbMin.AllowNegative = False
        Me.XtbMin.AllowSpaces = False
        Me.XtbMin.AllowSplChars = False
        Me.XtbMin.Appearance = 0
        Me.XtbMin.AssocCtl = ""
        Me.XtbMin.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.XtbMin.BorderStyle1 = 1
        Me.XtbMin.CaseType = xtb.xtb.eCaseType.eMixedCase
        Me.XtbMin.DataType = xtb.xtb.eDataType.eLong
        Me.XtbMin.DateMask = "dd/mm/yyyy"
        Me.XtbMin.DecimalPlaces = CType(0, Short)
        Me.XtbMin.DefaultText = "0"
        Me.XtbMin.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.XtbMin.Editable = True
        Me.XtbMin.FieldName = ""
        Me.XtbMin.ForeColor = System.Drawing.Color.Gray
        Me.XtbMin.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbMin.Location = New System.Drawing.Point(137, 17)
        Me.XtbMin.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.XtbMin.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbMin.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbMin.MaintainState = True
        Me.XtbMin.MaxLength = 2
        Me.XtbMin.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.XtbMin.Name = "XtbMin"
        Me.XtbMin.Persist = False
        Me.XtbMin.RangeMax = 0
        Me.XtbMin.RangeMin = 0
        Me.XtbMin.Required = True
        Me.XtbMin.SaveData = True
        Me.XtbMin.Size = New System.Drawing.Size(55, 20)
        Me.XtbMin.TabIndex = 1
        Me.XtbMin.TabOnReturnKey = True
        Me.XtbMin.Text = "0"
        Me.XtbMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.XtbMin.ValidData = True
        Me.XtbMin.ValidKeys = ""
        Me.XtbMin.ValidKeysData = Nothing
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(104, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Min."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Hr."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.XtbMin)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.XtbHr)
        Me.GroupBox1.Location = New System.Drawing.Point(224, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(202, 48)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Time Interval"
        '
        'lblRecordsStatus
        '
        Me.lblRecordsStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblRecordsStatus.Location = New System.Drawing.Point(7, 94)
        Me.lblRecordsStatus.Name = "lblRecordsStatus"
        Me.lblRecordsStatus.Size = New System.Drawing.Size(170, 42)
        Me.lblRecordsStatus.TabIndex = 8
        '
        'frmSMSFileGeneration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(434, 140)
        Me.Controls.Add(Me.lblRecordsStatus)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ccbSegments)
        Me.Controls.Add(Me.lblSegment)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnFilePath)
        Me.Controls.Add(Me.xtbFilePath)
        Me.Name = "frmSMSFileGeneration"
        Me.Text = "SMS File Generation          "
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents ccbSegments As CheckComboBoxTest.CheckedComboBox
    Friend WithEvents btnFilePath As System.Windows.Forms.Button
    Friend WithEvents xtbFilePath As xtb.xtb
    Friend WithEvents lblSegment As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents XtbHr As xtb.xtb
    Friend WithEvents XtbMin As xtb.xtb
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblRecordsStatus As System.Windows.Forms.Label
End Class
