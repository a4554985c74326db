<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileImport1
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileImport1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.xtbFileName = New xtb.xtb(Me.components)
        Me.btnOpenFile = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblStatus = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnImport = New System.Windows.Forms.Button
        Me.lblFileFormat = New System.Windows.Forms.Label
        Me.cfgFileFormat = New C1.Win.C1FlexGrid.C1FlexGrid
        CType(Me.cfgFileFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "NSE Cash Trade File"
        '
        'xtbFileName
        '
        Me.xtbFileName.Alignment = 0
        Me.xtbFileName.AllowNegative = False
        Me.xtbFileName.AllowSpaces = True
        Me.xtbFileName.AllowSplChars = False
        Me.xtbFileName.Appearance = 0
        Me.xtbFileName.AssocCtl = ""
        Me.xtbFileName.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.BorderStyle1 = 1
        Me.xtbFileName.CaseType = xtb.xtb.eCaseType.xCaseNone
        Me.xtbFileName.DataType = xtb.xtb.eDataType.xString
        Me.xtbFileName.DateMask = "dd/mm/yyyy"
        Me.xtbFileName.DecimalPlaces = CType(2, Short)
        Me.xtbFileName.DefaultText = ""
        Me.xtbFileName.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFileName.Editable = True
        Me.xtbFileName.FieldName = ""
        Me.xtbFileName.ForeColor = System.Drawing.Color.Gray
        Me.xtbFileName.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.Location = New System.Drawing.Point(12, 25)
        Me.xtbFileName.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFileName.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFileName.MaintainState = True
        Me.xtbFileName.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFileName.Name = "xtbFileName"
        Me.xtbFileName.Persist = False
        Me.xtbFileName.RangeMax = 0
        Me.xtbFileName.RangeMin = 0
        Me.xtbFileName.Required = False
        Me.xtbFileName.SaveData = True
        Me.xtbFileName.Size = New System.Drawing.Size(378, 21)
        Me.xtbFileName.TabIndex = 1
        Me.xtbFileName.TabOnReturnKey = True
        Me.xtbFileName.ValidData = False
        Me.xtbFileName.ValidKeys = ""
        Me.xtbFileName.ValidKeysData = Nothing
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenFile.Location = New System.Drawing.Point(394, 25)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(24, 21)
        Me.btnOpenFile.TabIndex = 2
        Me.btnOpenFile.Text = "..."
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(343, 55)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(9, 60)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(38, 13)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "Status"
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(267, 55)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'lblFileFormat
        '
        Me.lblFileFormat.AutoSize = True
        Me.lblFileFormat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileFormat.Location = New System.Drawing.Point(15, 81)
        Me.lblFileFormat.Name = "lblFileFormat"
        Me.lblFileFormat.Size = New System.Drawing.Size(127, 13)
        Me.lblFileFormat.TabIndex = 15
        Me.lblFileFormat.Text = "File Format to Upload"
        Me.lblFileFormat.Visible = False
        '
        'cfgFileFormat
        '
        Me.cfgFileFormat.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgFileFormat.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.cfgFileFormat.Location = New System.Drawing.Point(13, 95)
        Me.cfgFileFormat.Name = "cfgFileFormat"
        Me.cfgFileFormat.Rows.DefaultSize = 18
        Me.cfgFileFormat.Size = New System.Drawing.Size(405, 73)
        Me.cfgFileFormat.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgFileFormat.Styles"))
        Me.cfgFileFormat.TabIndex = 14
        Me.cfgFileFormat.Visible = False
        '
        'frmFileImport1
        '
        Me.AcceptButton = Me.btnImport
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(427, 80)
        Me.Controls.Add(Me.lblFileFormat)
        Me.Controls.Add(Me.cfgFileFormat)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.xtbFileName)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileImport1"
        Me.Text = "File Import Wizard"
        CType(Me.cfgFileFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents xtbFileName As xtb.xtb
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents lblFileFormat As System.Windows.Forms.Label
    Friend WithEvents cfgFileFormat As C1.Win.C1FlexGrid.C1FlexGrid
End Class
