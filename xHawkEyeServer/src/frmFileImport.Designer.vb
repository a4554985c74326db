<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileImport))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.cfgImport = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.cfgFileFormat = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblFileFormat = New System.Windows.Forms.Label()
        Me.cmnuCRISP = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnu_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnu_SaveAs_CSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.ccbSeg = New CheckComboBoxTest.CheckedComboBox()
        Me.lblSegment = New System.Windows.Forms.Label()
        CType(Me.cfgImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgFileFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuCRISP.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(440, 252)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(359, 252)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'cfgImport
        '
        Me.cfgImport.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.cfgImport.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgImport.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.cfgImport.Location = New System.Drawing.Point(5, 31)
        Me.cfgImport.MinimumSize = New System.Drawing.Size(510, 215)
        Me.cfgImport.Name = "cfgImport"
        Me.cfgImport.Rows.DefaultSize = 18
        Me.cfgImport.Size = New System.Drawing.Size(510, 215)
        Me.cfgImport.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgImport.Styles"))
        Me.cfgImport.TabIndex = 2
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(106, 13)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Import following files"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 257)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(48, 13)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "lblStatus"
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Checked = True
        Me.chkAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAll.Location = New System.Drawing.Point(124, 8)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(69, 17)
        Me.chkAll.TabIndex = 1
        Me.chkAll.Text = "Select All"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'cfgFileFormat
        '
        Me.cfgFileFormat.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgFileFormat.ColumnInfo = "10,1,0,0,0,90,Columns:"
        Me.cfgFileFormat.Location = New System.Drawing.Point(5, 294)
        Me.cfgFileFormat.Name = "cfgFileFormat"
        Me.cfgFileFormat.Rows.DefaultSize = 18
        Me.cfgFileFormat.Size = New System.Drawing.Size(510, 73)
        Me.cfgFileFormat.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgFileFormat.Styles"))
        Me.cfgFileFormat.TabIndex = 15
        Me.cfgFileFormat.Visible = False
        '
        'lblFileFormat
        '
        Me.lblFileFormat.AutoSize = True
        Me.lblFileFormat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileFormat.Location = New System.Drawing.Point(12, 278)
        Me.lblFileFormat.Name = "lblFileFormat"
        Me.lblFileFormat.Size = New System.Drawing.Size(127, 13)
        Me.lblFileFormat.TabIndex = 16
        Me.lblFileFormat.Text = "File Format to Upload"
        Me.lblFileFormat.Visible = False
        '
        'cmnuCRISP
        '
        Me.cmnuCRISP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnu_SaveAs})
        Me.cmnuCRISP.Name = "cmnuDTREPORT"
        Me.cmnuCRISP.Size = New System.Drawing.Size(115, 26)
        '
        'cmnu_SaveAs
        '
        Me.cmnu_SaveAs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnu_SaveAs_CSV})
        Me.cmnu_SaveAs.Name = "cmnu_SaveAs"
        Me.cmnu_SaveAs.Size = New System.Drawing.Size(114, 22)
        Me.cmnu_SaveAs.Text = "Save As"
        '
        'cmnu_SaveAs_CSV
        '
        Me.cmnu_SaveAs_CSV.Name = "cmnu_SaveAs_CSV"
        Me.cmnu_SaveAs_CSV.Size = New System.Drawing.Size(95, 22)
        Me.cmnu_SaveAs_CSV.Text = "CSV"
        '
        'ccbSeg
        '
        Me.ccbSeg.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ccbSeg.CheckOnClick = True
        Me.ccbSeg.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ccbSeg.DropDownHeight = 1
        Me.ccbSeg.FormattingEnabled = True
        Me.ccbSeg.IntegralHeight = False
        Me.ccbSeg.Location = New System.Drawing.Point(293, 3)
        Me.ccbSeg.Name = "ccbSeg"
        Me.ccbSeg.Size = New System.Drawing.Size(175, 22)
        Me.ccbSeg.TabIndex = 19
        Me.ccbSeg.ValueSeparator = ", "
        Me.ccbSeg.Visible = False
        '
        'lblSegment
        '
        Me.lblSegment.AutoSize = True
        Me.lblSegment.Location = New System.Drawing.Point(238, 6)
        Me.lblSegment.Name = "lblSegment"
        Me.lblSegment.Size = New System.Drawing.Size(49, 13)
        Me.lblSegment.TabIndex = 18
        Me.lblSegment.Text = "Segment"
        Me.lblSegment.Visible = False
        '
        'frmFileImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 279)
        Me.Controls.Add(Me.ccbSeg)
        Me.Controls.Add(Me.lblSegment)
        Me.Controls.Add(Me.lblFileFormat)
        Me.Controls.Add(Me.cfgFileFormat)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cfgImport)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnImport)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmFileImport"
        Me.Text = "File Import Wizard"
        CType(Me.cfgImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgFileFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuCRISP.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents cfgImport As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents cfgFileFormat As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblFileFormat As System.Windows.Forms.Label
    Friend WithEvents cmnuCRISP As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnu_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnu_SaveAs_CSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ccbSeg As CheckComboBoxTest.CheckedComboBox
    Friend WithEvents lblSegment As System.Windows.Forms.Label
End Class
