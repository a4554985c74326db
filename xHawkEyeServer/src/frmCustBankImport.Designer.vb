<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustBankImport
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
        Me.lstFileInfo = New System.Windows.Forms.ListBox()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.xtbFileName = New xtb.xtb(Me.components)
        Me.lblFilePath = New System.Windows.Forms.Label()
        Me.lblFileInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstFileInfo
        '
        Me.lstFileInfo.BackColor = System.Drawing.Color.Azure
        Me.lstFileInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFileInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFileInfo.FormattingEnabled = True
        Me.lstFileInfo.Location = New System.Drawing.Point(12, 98)
        Me.lstFileInfo.Name = "lstFileInfo"
        Me.lstFileInfo.Size = New System.Drawing.Size(406, 145)
        Me.lstFileInfo.TabIndex = 14
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnImport.Location = New System.Drawing.Point(267, 59)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 13
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnClose.Location = New System.Drawing.Point(343, 59)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnOpenFile
        '
        Me.btnOpenFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnOpenFile.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenFile.Location = New System.Drawing.Point(394, 29)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(24, 21)
        Me.btnOpenFile.TabIndex = 11
        Me.btnOpenFile.Text = "..."
        Me.btnOpenFile.UseVisualStyleBackColor = False
        '
        'xtbFileName
        '
        Me.xtbFileName.Alignment = CType(0, Short)
        Me.xtbFileName.AllowNegative = False
        Me.xtbFileName.AllowSpaces = True
        Me.xtbFileName.AllowSplChars = False
        Me.xtbFileName.Appearance = CType(0, Short)
        Me.xtbFileName.AssocCtl = ""
        Me.xtbFileName.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.xtbFileName.BorderStyle1 = CType(1, Short)
        Me.xtbFileName.CaseType = CType(0, xtb.xtb.eCaseType)
        Me.xtbFileName.DataType = CType(0, xtb.xtb.eDataType)
        Me.xtbFileName.DateMask = "dd/mm/yyyy"
        Me.xtbFileName.DecimalPlaces = CType(2, Short)
        Me.xtbFileName.DefaultText = ""
        Me.xtbFileName.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFileName.Editable = True
        Me.xtbFileName.FieldName = ""
        Me.xtbFileName.ForeColor = System.Drawing.Color.Gray
        Me.xtbFileName.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.Location = New System.Drawing.Point(12, 29)
        Me.xtbFileName.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFileName.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.MaintainState = True
        Me.xtbFileName.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.Name = "xtbFileName"
        Me.xtbFileName.Persist = False
        Me.xtbFileName.RangeMax = 0.0R
        Me.xtbFileName.RangeMin = 0.0R
        Me.xtbFileName.Required = False
        Me.xtbFileName.SaveData = True
        Me.xtbFileName.Size = New System.Drawing.Size(378, 21)
        Me.xtbFileName.TabIndex = 10
        Me.xtbFileName.TabOnReturnKey = True
        Me.xtbFileName.ValidData = False
        Me.xtbFileName.ValidKeys = ""
        Me.xtbFileName.ValidKeysData = Nothing
        '
        'lblFilePath
        '
        Me.lblFilePath.AutoSize = True
        Me.lblFilePath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilePath.Location = New System.Drawing.Point(12, 13)
        Me.lblFilePath.Name = "lblFilePath"
        Me.lblFilePath.Size = New System.Drawing.Size(58, 13)
        Me.lblFilePath.TabIndex = 15
        Me.lblFilePath.Text = "File Path:"
        '
        'lblFileInfo
        '
        Me.lblFileInfo.AutoSize = True
        Me.lblFileInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileInfo.Location = New System.Drawing.Point(12, 82)
        Me.lblFileInfo.Name = "lblFileInfo"
        Me.lblFileInfo.Size = New System.Drawing.Size(55, 13)
        Me.lblFileInfo.TabIndex = 16
        Me.lblFileInfo.Text = "File Info:"
        '
        'frmCustBankImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(430, 254)
        Me.Controls.Add(Me.lblFileInfo)
        Me.Controls.Add(Me.lblFilePath)
        Me.Controls.Add(Me.lstFileInfo)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.xtbFileName)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustBankImport"
        Me.Text = "Customer bank master import"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstFileInfo As System.Windows.Forms.ListBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents xtbFileName As xtb.xtb
    Friend WithEvents lblFilePath As System.Windows.Forms.Label
    Friend WithEvents lblFileInfo As System.Windows.Forms.Label
End Class
