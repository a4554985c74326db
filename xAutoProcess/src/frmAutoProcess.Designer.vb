<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoProcess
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
        Me.btnStartUPLOADFNOSPAN = New System.Windows.Forms.Button()
        Me.lblstatus = New System.Windows.Forms.Label()
        Me.lblSpanUploaded = New System.Windows.Forms.Label()
        Me.PgbSPAN = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'btnStartUPLOADFNOSPAN
        '
        Me.btnStartUPLOADFNOSPAN.AccessibleRole = System.Windows.Forms.AccessibleRole.Text
        Me.btnStartUPLOADFNOSPAN.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnStartUPLOADFNOSPAN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStartUPLOADFNOSPAN.Location = New System.Drawing.Point(68, 12)
        Me.btnStartUPLOADFNOSPAN.Name = "btnStartUPLOADFNOSPAN"
        Me.btnStartUPLOADFNOSPAN.Size = New System.Drawing.Size(277, 23)
        Me.btnStartUPLOADFNOSPAN.TabIndex = 0
        Me.btnStartUPLOADFNOSPAN.Text = "Auto Download- Upload SPAN (FNO)"
        Me.btnStartUPLOADFNOSPAN.UseVisualStyleBackColor = True
        '
        'lblstatus
        '
        Me.lblstatus.AutoSize = True
        Me.lblstatus.ForeColor = System.Drawing.Color.Blue
        Me.lblstatus.Location = New System.Drawing.Point(12, 78)
        Me.lblstatus.Name = "lblstatus"
        Me.lblstatus.Size = New System.Drawing.Size(0, 13)
        Me.lblstatus.TabIndex = 1
        '
        'lblSpanUploaded
        '
        Me.lblSpanUploaded.AutoSize = True
        Me.lblSpanUploaded.ForeColor = System.Drawing.Color.Red
        Me.lblSpanUploaded.Location = New System.Drawing.Point(12, 53)
        Me.lblSpanUploaded.Name = "lblSpanUploaded"
        Me.lblSpanUploaded.Size = New System.Drawing.Size(54, 13)
        Me.lblSpanUploaded.TabIndex = 1
        Me.lblSpanUploaded.Text = "Last Span"
        '
        'PgbSPAN
        '
        Me.PgbSPAN.Location = New System.Drawing.Point(83, 100)
        Me.PgbSPAN.Name = "PgbSPAN"
        Me.PgbSPAN.Size = New System.Drawing.Size(242, 14)
        Me.PgbSPAN.TabIndex = 2
        Me.PgbSPAN.Visible = False
        '
        'frmAutoProcess
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(413, 127)
        Me.Controls.Add(Me.PgbSPAN)
        Me.Controls.Add(Me.lblSpanUploaded)
        Me.Controls.Add(Me.lblstatus)
        Me.Controls.Add(Me.btnStartUPLOADFNOSPAN)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.Name = "frmAutoProcess"
        Me.Text = "Auto Download- Upload SPAN (FNO)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnStartUPLOADFNOSPAN As System.Windows.Forms.Button
    Friend WithEvents lblstatus As System.Windows.Forms.Label
    Friend WithEvents lblSpanUploaded As System.Windows.Forms.Label
    Friend WithEvents PgbSPAN As System.Windows.Forms.ProgressBar
End Class
