<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLog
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
        Me.XtbLog = New xtb.xtb(Me.components)
        Me.SuspendLayout()
        '
        'XtbLog
        '
        Me.XtbLog.Alignment = 0
        Me.XtbLog.AllowNegative = False
        Me.XtbLog.AllowSpaces = True
        Me.XtbLog.AllowSplChars = False
        Me.XtbLog.Appearance = 0
        Me.XtbLog.AssocCtl = ""
        Me.XtbLog.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbLog.BorderStyle1 = 1
        Me.XtbLog.CaseType = xtb.xtb.eCaseType.AsIs
        Me.XtbLog.DataType = xtb.xtb.eDataType.All
        Me.XtbLog.DateMask = "dd/mm/yyyy"
        Me.XtbLog.DecimalPlaces = CType(2, Short)
        Me.XtbLog.DefaultText = ""
        Me.XtbLog.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.XtbLog.Editable = True
        Me.XtbLog.FieldName = ""
        Me.XtbLog.ForeColor = System.Drawing.Color.Gray
        Me.XtbLog.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbLog.Location = New System.Drawing.Point(-1, -1)
        Me.XtbLog.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.XtbLog.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.XtbLog.MaintainState = True
        Me.XtbLog.Multiline = True
        Me.XtbLog.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.XtbLog.Name = "XtbLog"
        Me.XtbLog.Persist = False
        Me.XtbLog.RangeMax = 0.0R
        Me.XtbLog.RangeMin = 0.0R
        Me.XtbLog.Required = False
        Me.XtbLog.SaveData = True
        Me.XtbLog.Size = New System.Drawing.Size(458, 187)
        Me.XtbLog.TabIndex = 0
        Me.XtbLog.TabOnReturnKey = True
        Me.XtbLog.ValidData = False
        Me.XtbLog.ValidKeys = ""
        Me.XtbLog.ValidKeysData = Nothing
        '
        'frmLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(438, 168)
        Me.Controls.Add(Me.XtbLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "frmLog"
        Me.Text = "Log"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents XtbLog As xtb.xtb
End Class
