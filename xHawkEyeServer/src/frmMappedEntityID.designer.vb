<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMappedEntityID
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMappedEntityID))
        Me.c1fgMappedEntityID = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.btnShow = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cmbSelect = New System.Windows.Forms.ComboBox()
        CType(Me.c1fgMappedEntityID, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'c1fgMappedEntityID
        '
        Me.c1fgMappedEntityID.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.c1fgMappedEntityID.Location = New System.Drawing.Point(12, 46)
        Me.c1fgMappedEntityID.Name = "c1fgMappedEntityID"
        Me.c1fgMappedEntityID.Rows.Count = 1
        Me.c1fgMappedEntityID.Rows.DefaultSize = 18
        Me.c1fgMappedEntityID.Size = New System.Drawing.Size(921, 471)
        Me.c1fgMappedEntityID.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgMappedEntityID.Styles"))
        Me.c1fgMappedEntityID.TabIndex = 5
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(26, 15)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(95, 13)
        Me.lblSelect.TabIndex = 6
        Me.lblSelect.Text = "SELECT LOGINID"
        '
        'btnShow
        '
        Me.btnShow.Location = New System.Drawing.Point(398, 12)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(75, 23)
        Me.btnShow.TabIndex = 8
        Me.btnShow.Text = "Show"
        Me.btnShow.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(869, 527)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(55, 23)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmbSelect
        '
        Me.cmbSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cmbSelect.FormattingEnabled = True
        Me.cmbSelect.Location = New System.Drawing.Point(143, 12)
        Me.cmbSelect.Name = "cmbSelect"
        Me.cmbSelect.Size = New System.Drawing.Size(209, 21)
        Me.cmbSelect.TabIndex = 7
        '
        'frmMappedEntityID
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(951, 562)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.cmbSelect)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.c1fgMappedEntityID)
        Me.Name = "frmMappedEntityID"
        Me.Text = "Mapped EntityID"
        CType(Me.c1fgMappedEntityID, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents c1fgMappedEntityID As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents btnShow As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cmbSelect As System.Windows.Forms.ComboBox
End Class
