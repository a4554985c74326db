<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDayReset
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSegment = New System.Windows.Forms.Label()
        Me.ccbSeg = New CheckComboBoxTest.CheckedComboBox()
        Me.chkBOD = New System.Windows.Forms.CheckBox()
        Me.chkIntraDay = New System.Windows.Forms.CheckBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSegment
        '
        Me.lblSegment.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Location = New System.Drawing.Point(6, 11)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(49, 13)
        Me.lblSegment.TabIndex = 9
        Me.lblSegment.Text = "Segment"
        '
        'ccbSeg
        '
        Me.ccbSeg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ccbSeg.CheckOnClick = True
        Me.ccbSeg.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ccbSeg.DropDownHeight = 1
        Me.ccbSeg.FormattingEnabled = True
        Me.ccbSeg.IntegralHeight = False
        Me.ccbSeg.Location = New System.Drawing.Point(61, 8)
        Me.ccbSeg.Name = "ccbSeg"
        Me.ccbSeg.Size = New System.Drawing.Size(151, 21)
        Me.ccbSeg.TabIndex = 8
        Me.ccbSeg.ValueSeparator = ", "
        '
        'chkBOD
        '
        Me.chkBOD.AutoSize = True
        Me.chkBOD.Location = New System.Drawing.Point(23, 51)
        Me.chkBOD.Name = "chkBOD"
        Me.chkBOD.Size = New System.Drawing.Size(49, 17)
        Me.chkBOD.TabIndex = 10
        Me.chkBOD.Text = "BOD"
        Me.chkBOD.UseVisualStyleBackColor = True
        '
        'chkIntraDay
        '
        Me.chkIntraDay.AutoSize = True
        Me.chkIntraDay.Location = New System.Drawing.Point(98, 50)
        Me.chkIntraDay.Name = "chkIntraDay"
        Me.chkIntraDay.Size = New System.Drawing.Size(69, 17)
        Me.chkIntraDay.TabIndex = 11
        Me.chkIntraDay.Text = "Intra Day"
        Me.chkIntraDay.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Location = New System.Drawing.Point(123, 78)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 23)
        Me.btnReset.TabIndex = 12
        Me.btnReset.Text = "&Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'frmDayReset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 113)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.chkIntraDay)
        Me.Controls.Add(Me.chkBOD)
        Me.Controls.Add(Me.lblSegment)
        Me.Controls.Add(Me.ccbSeg)
        Me.MaximizeBox = False
        Me.Name = "frmDayReset"
        Me.Text = "DayReset"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSegment As System.Windows.Forms.Label
    Friend WithEvents ccbSeg As CheckComboBoxTest.CheckedComboBox
    Friend WithEvents chkBOD As System.Windows.Forms.CheckBox
    Friend WithEvents chkIntraDay As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
End Class
