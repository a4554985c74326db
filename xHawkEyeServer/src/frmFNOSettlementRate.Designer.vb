<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFNOSettlementRate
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
        Me.chkAutoFOSettlement = New DevExpress.XtraEditors.CheckEdit()
        Me.btnReload = New DevExpress.XtraEditors.SimpleButton()
        Me.LBLFO = New DevExpress.XtraEditors.LabelControl()
        CType(Me.chkAutoFOSettlement.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkAutoFOSettlement
        '
        Me.chkAutoFOSettlement.Location = New System.Drawing.Point(12, 10)
        Me.chkAutoFOSettlement.Name = "chkAutoFOSettlement"
        Me.chkAutoFOSettlement.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoFOSettlement.Properties.Appearance.Options.UseFont = True
        Me.chkAutoFOSettlement.Properties.Caption = "Auto"
        Me.chkAutoFOSettlement.Size = New System.Drawing.Size(53, 19)
        Me.chkAutoFOSettlement.TabIndex = 0
        '
        'btnReload
        '
        Me.btnReload.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReload.Appearance.Options.UseFont = True
        Me.btnReload.Location = New System.Drawing.Point(71, 9)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(58, 20)
        Me.btnReload.TabIndex = 1
        Me.btnReload.Text = "Reload"
        '
        'LBLFO
        '
        Me.LBLFO.Location = New System.Drawing.Point(12, 38)
        Me.LBLFO.Name = "LBLFO"
        Me.LBLFO.Size = New System.Drawing.Size(0, 13)
        Me.LBLFO.TabIndex = 2
        '
        'frmFNOSettlementRate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(218, 59)
        Me.Controls.Add(Me.LBLFO)
        Me.Controls.Add(Me.btnReload)
        Me.Controls.Add(Me.chkAutoFOSettlement)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFNOSettlementRate"
        Me.Text = "FNO Settlement Rate"
        CType(Me.chkAutoFOSettlement.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAutoFOSettlement As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnReload As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LBLFO As DevExpress.XtraEditors.LabelControl
End Class
