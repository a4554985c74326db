<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMornProc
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
        Me.lblMornProcStatus = New System.Windows.Forms.Label
        Me.btnMornProc = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblMornProcStatus
        '
        Me.lblMornProcStatus.AutoSize = True
        Me.lblMornProcStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMornProcStatus.Location = New System.Drawing.Point(12, 9)
        Me.lblMornProcStatus.Name = "lblMornProcStatus"
        Me.lblMornProcStatus.Size = New System.Drawing.Size(223, 13)
        Me.lblMornProcStatus.TabIndex = 0
        Me.lblMornProcStatus.Text = "Morning Process already run earlier today at "
        '
        'btnMornProc
        '
        Me.btnMornProc.Location = New System.Drawing.Point(295, 30)
        Me.btnMornProc.Name = "btnMornProc"
        Me.btnMornProc.Size = New System.Drawing.Size(75, 23)
        Me.btnMornProc.TabIndex = 1
        Me.btnMornProc.Text = "Morn Proc"
        Me.btnMornProc.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(370, 30)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmMornProc
        '
        Me.AcceptButton = Me.btnMornProc
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 64)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnMornProc)
        Me.Controls.Add(Me.lblMornProcStatus)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMornProc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "  Morning Process"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMornProcStatus As System.Windows.Forms.Label
    Friend WithEvents btnMornProc As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
