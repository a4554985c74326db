<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseBackup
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
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.xtbBackupPath = New xtb.xtb(Me.components)
        Me.btnBackup = New System.Windows.Forms.Button()
        Me.btnbrowse = New System.Windows.Forms.Button()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'xtbBackupPath
        '
        Me.xtbBackupPath.Alignment = 0
        Me.xtbBackupPath.AllowNegative = False
        Me.xtbBackupPath.AllowSpaces = True
        Me.xtbBackupPath.AllowSplChars = False
        Me.xtbBackupPath.Appearance = 0
        Me.xtbBackupPath.AssocCtl = ""
        Me.xtbBackupPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBackupPath.BorderStyle1 = 1
        Me.xtbBackupPath.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbBackupPath.DataType = xtb.xtb.eDataType.[String]
        Me.xtbBackupPath.DateMask = "dd/mm/yyyy"
        Me.xtbBackupPath.DecimalPlaces = CType(2, Short)
        Me.xtbBackupPath.DefaultText = ""
        Me.xtbBackupPath.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbBackupPath.Editable = True
        Me.xtbBackupPath.FieldName = ""
        Me.xtbBackupPath.ForeColor = System.Drawing.Color.Gray
        Me.xtbBackupPath.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBackupPath.Location = New System.Drawing.Point(48, 11)
        Me.xtbBackupPath.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbBackupPath.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBackupPath.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbBackupPath.MaintainState = True
        Me.xtbBackupPath.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbBackupPath.Name = "xtbBackupPath"
        Me.xtbBackupPath.Persist = False
        Me.xtbBackupPath.RangeMax = 0R
        Me.xtbBackupPath.RangeMin = 0R
        Me.xtbBackupPath.Required = False
        Me.xtbBackupPath.SaveData = True
        Me.xtbBackupPath.Size = New System.Drawing.Size(149, 20)
        Me.xtbBackupPath.TabIndex = 1
        Me.xtbBackupPath.TabOnReturnKey = True
        Me.xtbBackupPath.ValidData = True
        Me.xtbBackupPath.ValidKeys = ""
        Me.xtbBackupPath.ValidKeysData = Nothing
        '
        'btnBackup
        '
        Me.btnBackup.Location = New System.Drawing.Point(149, 38)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(75, 23)
        Me.btnBackup.TabIndex = 3
        Me.btnBackup.Text = "Back Up"
        Me.btnBackup.UseVisualStyleBackColor = True
        '
        'btnbrowse
        '
        Me.btnbrowse.Location = New System.Drawing.Point(203, 9)
        Me.btnbrowse.Name = "btnbrowse"
        Me.btnbrowse.Size = New System.Drawing.Size(21, 23)
        Me.btnbrowse.TabIndex = 2
        Me.btnbrowse.Text = "..."
        Me.btnbrowse.UseVisualStyleBackColor = True
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(12, 14)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(36, 13)
        Me.lblPath.TabIndex = 0
        Me.lblPath.Text = "PATH"
        '
        'frmDatabaseBackup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(237, 74)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.btnbrowse)
        Me.Controls.Add(Me.btnBackup)
        Me.Controls.Add(Me.xtbBackupPath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDatabaseBackup"
        Me.Text = "Database Backup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents xtbBackupPath As xtb.xtb
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents btnbrowse As System.Windows.Forms.Button
    Friend WithEvents lblPath As System.Windows.Forms.Label
End Class
