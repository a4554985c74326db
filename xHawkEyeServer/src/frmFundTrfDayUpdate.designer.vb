<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFundTrfDayUpdate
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
        Me.lblFundTrfDayUpdate = New System.Windows.Forms.Label()
        Me.xtbFundTrfDay = New xtb.xtb(Me.components)
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblFundTrfDayUpdate
        '
        Me.lblFundTrfDayUpdate.AutoSize = True
        Me.lblFundTrfDayUpdate.Location = New System.Drawing.Point(10, 16)
        Me.lblFundTrfDayUpdate.Name = "lblFundTrfDayUpdate"
        Me.lblFundTrfDayUpdate.Size = New System.Drawing.Size(133, 13)
        Me.lblFundTrfDayUpdate.TabIndex = 1
        Me.lblFundTrfDayUpdate.Text = "Fund Transfer Day Update"
        '
        'xtbFundTrfDay
        '
        Me.xtbFundTrfDay.Alignment = 0
        Me.xtbFundTrfDay.AllowNegative = False
        Me.xtbFundTrfDay.AllowSpaces = False
        Me.xtbFundTrfDay.AllowSplChars = False
        Me.xtbFundTrfDay.Appearance = 0
        Me.xtbFundTrfDay.AssocCtl = ""
        Me.xtbFundTrfDay.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFundTrfDay.BorderStyle1 = 1
        Me.xtbFundTrfDay.CaseType = xtb.xtb.eCaseType.UCase
        Me.xtbFundTrfDay.DataType = xtb.xtb.eDataType.Int
        Me.xtbFundTrfDay.DateMask = "dd/mm/yyyy"
        Me.xtbFundTrfDay.DecimalPlaces = CType(0, Short)
        Me.xtbFundTrfDay.DefaultText = ""
        Me.xtbFundTrfDay.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFundTrfDay.Editable = True
        Me.xtbFundTrfDay.FieldName = ""
        Me.xtbFundTrfDay.ForeColor = System.Drawing.Color.Gray
        Me.xtbFundTrfDay.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFundTrfDay.Location = New System.Drawing.Point(149, 13)
        Me.xtbFundTrfDay.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFundTrfDay.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFundTrfDay.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFundTrfDay.MaintainState = True
        Me.xtbFundTrfDay.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFundTrfDay.Name = "xtbFundTrfDay"
        Me.xtbFundTrfDay.Persist = False
        Me.xtbFundTrfDay.RangeMax = 0.0R
        Me.xtbFundTrfDay.RangeMin = 0.0R
        Me.xtbFundTrfDay.Required = False
        Me.xtbFundTrfDay.SaveData = True
        Me.xtbFundTrfDay.Size = New System.Drawing.Size(100, 20)
        Me.xtbFundTrfDay.TabIndex = 2
        Me.xtbFundTrfDay.TabOnReturnKey = True
        Me.xtbFundTrfDay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbFundTrfDay.ValidData = True
        Me.xtbFundTrfDay.ValidKeys = ""
        Me.xtbFundTrfDay.ValidKeysData = Nothing
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(54, 42)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 3
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(149, 42)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmFundTrfDayUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(266, 69)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.xtbFundTrfDay)
        Me.Controls.Add(Me.lblFundTrfDayUpdate)
        Me.MaximizeBox = False
        Me.Name = "frmFundTrfDayUpdate"
        Me.Text = "Fund Tranfer Day Update"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFundTrfDayUpdate As System.Windows.Forms.Label
    Friend WithEvents xtbFundTrfDay As xtb.xtb
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
