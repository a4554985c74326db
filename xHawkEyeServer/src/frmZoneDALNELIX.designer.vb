<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZoneDALNELIX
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZoneDALNELIX))
        Me.c1fgZone = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.rdZoneID = New System.Windows.Forms.RadioButton
        Me.rdZoneRemarks = New System.Windows.Forms.RadioButton
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnInsert = New System.Windows.Forms.Button
        CType(Me.c1fgZone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'c1fgZone
        '
        Me.c1fgZone.ColumnInfo = "1,0,0,0,0,90,Columns:0{Width:137;TextAlignFixed:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.c1fgZone.Location = New System.Drawing.Point(19, 46)
        Me.c1fgZone.Name = "c1fgZone"
        Me.c1fgZone.Rows.Count = 1
        Me.c1fgZone.Rows.DefaultSize = 18
        Me.c1fgZone.Size = New System.Drawing.Size(141, 162)
        Me.c1fgZone.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgZone.Styles"))
        Me.c1fgZone.TabIndex = 6
        '
        'rdZoneID
        '
        Me.rdZoneID.AutoSize = True
        Me.rdZoneID.Checked = True
        Me.rdZoneID.Location = New System.Drawing.Point(18, 13)
        Me.rdZoneID.Name = "rdZoneID"
        Me.rdZoneID.Size = New System.Drawing.Size(64, 17)
        Me.rdZoneID.TabIndex = 0
        Me.rdZoneID.TabStop = True
        Me.rdZoneID.Text = "Zone ID"
        Me.rdZoneID.UseVisualStyleBackColor = True
        '
        'rdZoneRemarks
        '
        Me.rdZoneRemarks.AutoSize = True
        Me.rdZoneRemarks.Location = New System.Drawing.Point(86, 13)
        Me.rdZoneRemarks.Name = "rdZoneRemarks"
        Me.rdZoneRemarks.Size = New System.Drawing.Size(95, 17)
        Me.rdZoneRemarks.TabIndex = 1
        Me.rdZoneRemarks.Text = "Zone Remarks"
        Me.rdZoneRemarks.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(93, 214)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(55, 23)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnInsert
        '
        Me.btnInsert.BackColor = System.Drawing.Color.White
        Me.btnInsert.Location = New System.Drawing.Point(29, 214)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(55, 23)
        Me.btnInsert.TabIndex = 2
        Me.btnInsert.Text = "&Insert"
        Me.btnInsert.UseVisualStyleBackColor = False
        '
        'frmZoneDALNELIX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(181, 240)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.rdZoneRemarks)
        Me.Controls.Add(Me.rdZoneID)
        Me.Controls.Add(Me.c1fgZone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximumSize = New System.Drawing.Size(187, 264)
        Me.Name = "frmZoneDALNELIX"
        Me.Text = "Zone Updation"
        CType(Me.c1fgZone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents c1fgZone As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents rdZoneID As System.Windows.Forms.RadioButton
    Friend WithEvents rdZoneRemarks As System.Windows.Forms.RadioButton
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
End Class
