<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWelvinorSettings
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
        Me.lblAmt = New System.Windows.Forms.Label()
        Me.xtbProc1 = New System.Windows.Forms.TextBox()
        Me.btnProc1 = New System.Windows.Forms.Button()
        Me.btnProc2 = New System.Windows.Forms.Button()
        Me.lblAmount = New System.Windows.Forms.Label()
        Me.xtbProc3 = New System.Windows.Forms.TextBox()
        Me.btnProc3 = New System.Windows.Forms.Button()
        Me.lblProc1 = New System.Windows.Forms.Label()
        Me.lblProc2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblAmt
        '
        Me.lblAmt.AutoSize = True
        Me.lblAmt.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblAmt.Location = New System.Drawing.Point(12, 12)
        Me.lblAmt.Name = "lblAmt"
        Me.lblAmt.Size = New System.Drawing.Size(52, 13)
        Me.lblAmt.TabIndex = 25
        Me.lblAmt.Text = "Amount"
        '
        'xtbProc1
        '
        Me.xtbProc1.Location = New System.Drawing.Point(70, 10)
        Me.xtbProc1.MaxLength = 8
        Me.xtbProc1.Name = "xtbProc1"
        Me.xtbProc1.Size = New System.Drawing.Size(64, 21)
        Me.xtbProc1.TabIndex = 26
        '
        'btnProc1
        '
        Me.btnProc1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.btnProc1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnProc1.Location = New System.Drawing.Point(150, 10)
        Me.btnProc1.Name = "btnProc1"
        Me.btnProc1.Size = New System.Drawing.Size(66, 23)
        Me.btnProc1.TabIndex = 27
        Me.btnProc1.Text = "Process1"
        Me.btnProc1.UseVisualStyleBackColor = False
        '
        'btnProc2
        '
        Me.btnProc2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnProc2.Location = New System.Drawing.Point(466, 12)
        Me.btnProc2.Name = "btnProc2"
        Me.btnProc2.Size = New System.Drawing.Size(66, 23)
        Me.btnProc2.TabIndex = 28
        Me.btnProc2.Text = "Process2"
        Me.btnProc2.UseVisualStyleBackColor = True
        '
        'lblAmount
        '
        Me.lblAmount.AutoSize = True
        Me.lblAmount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblAmount.Location = New System.Drawing.Point(11, 58)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(52, 13)
        Me.lblAmount.TabIndex = 29
        Me.lblAmount.Text = "Amount"
        '
        'xtbProc3
        '
        Me.xtbProc3.Location = New System.Drawing.Point(70, 55)
        Me.xtbProc3.MaxLength = 8
        Me.xtbProc3.Name = "xtbProc3"
        Me.xtbProc3.Size = New System.Drawing.Size(61, 21)
        Me.xtbProc3.TabIndex = 30
        '
        'btnProc3
        '
        Me.btnProc3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnProc3.Location = New System.Drawing.Point(150, 53)
        Me.btnProc3.Name = "btnProc3"
        Me.btnProc3.Size = New System.Drawing.Size(66, 23)
        Me.btnProc3.TabIndex = 31
        Me.btnProc3.Text = "Process3"
        Me.btnProc3.UseVisualStyleBackColor = True
        '
        'lblProc1
        '
        Me.lblProc1.AutoSize = True
        Me.lblProc1.Location = New System.Drawing.Point(233, 14)
        Me.lblProc1.Name = "lblProc1"
        Me.lblProc1.Size = New System.Drawing.Size(0, 13)
        Me.lblProc1.TabIndex = 32
        '
        'lblProc2
        '
        Me.lblProc2.AutoSize = True
        Me.lblProc2.Location = New System.Drawing.Point(618, 17)
        Me.lblProc2.Name = "lblProc2"
        Me.lblProc2.Size = New System.Drawing.Size(0, 13)
        Me.lblProc2.TabIndex = 33
        '
        'frmWelvinorSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 95)
        Me.Controls.Add(Me.lblProc2)
        Me.Controls.Add(Me.lblProc1)
        Me.Controls.Add(Me.btnProc3)
        Me.Controls.Add(Me.xtbProc3)
        Me.Controls.Add(Me.lblAmount)
        Me.Controls.Add(Me.btnProc2)
        Me.Controls.Add(Me.btnProc1)
        Me.Controls.Add(Me.xtbProc1)
        Me.Controls.Add(Me.lblAmt)
        Me.Name = "frmWelvinorSettings"
        Me.Text = " Welvinor Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAmt As System.Windows.Forms.Label
    Friend WithEvents xtbProc1 As System.Windows.Forms.TextBox
    Friend WithEvents btnProc1 As System.Windows.Forms.Button
    Friend WithEvents btnProc2 As System.Windows.Forms.Button
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents xtbProc3 As System.Windows.Forms.TextBox
    Friend WithEvents btnProc3 As System.Windows.Forms.Button
    Friend WithEvents lblProc1 As System.Windows.Forms.Label
    Friend WithEvents lblProc2 As System.Windows.Forms.Label
End Class
