<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSPANImport
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblImports = New System.Windows.Forms.Label
        Me.lstImports = New System.Windows.Forms.ListBox
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblImports
        '
        Me.lblImports.AutoSize = True
        Me.lblImports.Location = New System.Drawing.Point(12, 9)
        Me.lblImports.Name = "lblImports"
        Me.lblImports.Size = New System.Drawing.Size(95, 13)
        Me.lblImports.Text = "SPAN file imports"
        '
        'lstImports
        '
        Me.lstImports.Location = New System.Drawing.Point(12, 28)
        Me.lstImports.Name = "lstImports"
        Me.lstImports.Size = New System.Drawing.Size(260, 160)
        Me.lstImports.TabIndex = 0
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(116, 196)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 1
        Me.btnImport.Text = "&Import"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(197, 196)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "&Close"
        '
        'frmSPANImport
        '
        Me.AcceptButton = Me.btnImport
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(284, 231)
        Me.Controls.Add(Me.lblImports)
        Me.Controls.Add(Me.lstImports)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmSPANImport"
        Me.Text = "Span Imports"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lblImports As System.Windows.Forms.Label
    Friend WithEvents lstImports As System.Windows.Forms.ListBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
