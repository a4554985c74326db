<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMasterImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMasterImport))
        Me.pgb = New System.Windows.Forms.ProgressBar()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cfgImport = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ccbSeg = New CheckComboBoxTest.CheckedComboBox()
        Me.lblSegment = New System.Windows.Forms.Label()
        CType(Me.cfgImport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pgb
        '
        Me.pgb.Location = New System.Drawing.Point(15, 273)
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(239, 10)
        Me.pgb.TabIndex = 15
        Me.pgb.Visible = False
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Checked = True
        Me.chkAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAll.Location = New System.Drawing.Point(140, 11)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(69, 17)
        Me.chkAll.TabIndex = 10
        Me.chkAll.Text = "Select All"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(9, 256)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(48, 13)
        Me.lblStatus.TabIndex = 12
        Me.lblStatus.Text = "lblStatus"
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 12)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(106, 13)
        Me.lblInfo.TabIndex = 9
        Me.lblInfo.Text = "Import following files"
        '
        'cfgImport
        '
        Me.cfgImport.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgImport.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgImport.ColumnInfo = "3,0,0,0,0,90,Columns:0{Width:50;Name:""Import"";Caption:""Import"";DataType:System.Boolean;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:200;Name:""FileType"";Caption:""File Type"";AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:180;Name:""FileName"";Caption:""File Name"";}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.cfgImport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cfgImport.Location = New System.Drawing.Point(12, 33)
        Me.cfgImport.Name = "cfgImport"
        Me.cfgImport.Rows.Count = 1
        Me.cfgImport.Rows.DefaultSize = 18
        Me.cfgImport.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.CellRange
        Me.cfgImport.Size = New System.Drawing.Size(444, 211)
        Me.cfgImport.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgImport.Styles"))
        Me.cfgImport.TabIndex = 11
        Me.cfgImport.Tag = "MasterImport"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btnClose.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnClose.Location = New System.Drawing.Point(381, 256)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 14
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.Color.LightSkyBlue
        Me.btnImport.ForeColor = System.Drawing.Color.MidnightBlue
        Me.btnImport.Location = New System.Drawing.Point(306, 256)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 13
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = False
        '
        'ccbSeg
        '
        Me.ccbSeg.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ccbSeg.CheckOnClick = True
        Me.ccbSeg.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ccbSeg.DropDownHeight = 1
        Me.ccbSeg.FormattingEnabled = True
        Me.ccbSeg.IntegralHeight = False
        Me.ccbSeg.Location = New System.Drawing.Point(281, 7)
        Me.ccbSeg.Name = "ccbSeg"
        Me.ccbSeg.Size = New System.Drawing.Size(175, 22)
        Me.ccbSeg.TabIndex = 21
        Me.ccbSeg.ValueSeparator = ", "
        Me.ccbSeg.Visible = False
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Location = New System.Drawing.Point(226, 12)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(49, 13)
        Me.lblSegment.TabIndex = 20
        Me.lblSegment.Text = "Segment"
        Me.lblSegment.Visible = False
        '
        'frmMasterImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(468, 289)
        Me.Controls.Add(Me.ccbSeg)
        Me.Controls.Add(Me.lblSegment)
        Me.Controls.Add(Me.pgb)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cfgImport)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImport)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.Name = "frmMasterImport"
        Me.Text = "Scrip Master Import"
        CType(Me.cfgImport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pgb As System.Windows.Forms.ProgressBar
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cfgImport As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ccbSeg As CheckComboBoxTest.CheckedComboBox
    Friend WithEvents lblSegment As System.Windows.Forms.Label

End Class
