<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateBaseCapital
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
        Me.btnBaseCapital = New System.Windows.Forms.Button()
        Me.xtbBaseCapital = New xtb.xtb(Me.components)
        Me.lblBaseCap = New System.Windows.Forms.Label()
        Me.lblBaseCapital = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnBaseCapital
        '
        Me.btnBaseCapital.Location = New System.Drawing.Point(190, 9)
        Me.btnBaseCapital.Name = "btnBaseCapital"
        Me.btnBaseCapital.Size = New System.Drawing.Size(75, 23)
        Me.btnBaseCapital.TabIndex = 2
        Me.btnBaseCapital.Text = "Update"
        Me.btnBaseCapital.UseVisualStyleBackColor = True
        '
        'xtbBaseCapital
        '
        Me.xtbBaseCapital.Alignment = 0
        Me.xtbBaseCapital.AllowNegative = False
        Me.xtbBaseCapital.AllowSpaces = False
        Me.xtbBaseCapital.AllowSplChars = False
        Me.xtbBaseCapital.Appearance = 0
        Me.xtbBaseCapital.AssocCtl = ""
        Me.xtbBaseCapital.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBaseCapital.BorderStyle1 = 1
        Me.xtbBaseCapital.CaseType = xtb.xtb.eCaseType.UpperCase
        Me.xtbBaseCapital.DataType = xtb.xtb.eDataType.Numeric
        Me.xtbBaseCapital.DateMask = "dd/mm/yyyy"
        Me.xtbBaseCapital.DecimalPlaces = CType(0, Short)
        Me.xtbBaseCapital.DefaultText = ""
        Me.xtbBaseCapital.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbBaseCapital.Editable = True
        Me.xtbBaseCapital.FieldName = ""
        Me.xtbBaseCapital.ForeColor = System.Drawing.Color.Gray
        Me.xtbBaseCapital.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBaseCapital.Location = New System.Drawing.Point(84, 12)
        Me.xtbBaseCapital.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbBaseCapital.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBaseCapital.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBaseCapital.MaintainState = True
        Me.xtbBaseCapital.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBaseCapital.Name = "xtbBaseCapital"
        Me.xtbBaseCapital.Persist = False
        Me.xtbBaseCapital.RangeMax = 0.0R
        Me.xtbBaseCapital.RangeMin = 0.0R
        Me.xtbBaseCapital.Required = False
        Me.xtbBaseCapital.SaveData = True
        Me.xtbBaseCapital.Size = New System.Drawing.Size(100, 20)
        Me.xtbBaseCapital.TabIndex = 1
        Me.xtbBaseCapital.TabOnReturnKey = True
        Me.xtbBaseCapital.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbBaseCapital.ValidData = True
        Me.xtbBaseCapital.ValidKeys = ""
        Me.xtbBaseCapital.ValidKeysData = Nothing
        '
        'lblBaseCap
        '
        Me.lblBaseCap.AutoSize = True
        Me.lblBaseCap.Location = New System.Drawing.Point(65, 46)
        Me.lblBaseCap.Name = "lblBaseCap"
        Me.lblBaseCap.Size = New System.Drawing.Size(0, 13)
        Me.lblBaseCap.TabIndex = 3
        '
        'lblBaseCapital
        '
        Me.lblBaseCapital.AutoSize = True
        Me.lblBaseCapital.Location = New System.Drawing.Point(12, 14)
        Me.lblBaseCapital.Name = "lblBaseCapital"
        Me.lblBaseCapital.Size = New System.Drawing.Size(66, 13)
        Me.lblBaseCapital.TabIndex = 0
        Me.lblBaseCapital.Text = "Base Capital"
        '
        'frmUpdateBaseCapital
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(276, 44)
        Me.Controls.Add(Me.lblBaseCapital)
        Me.Controls.Add(Me.lblBaseCap)
        Me.Controls.Add(Me.xtbBaseCapital)
        Me.Controls.Add(Me.btnBaseCapital)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdateBaseCapital"
        Me.Text = "Base Capital"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnBaseCapital As System.Windows.Forms.Button
    Friend WithEvents xtbBaseCapital As xtb.xtb
    Friend WithEvents lblBaseCap As System.Windows.Forms.Label
    Friend WithEvents lblBaseCapital As System.Windows.Forms.Label
End Class
