<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcess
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcess))
        Me.c1Process = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnStartProcess = New System.Windows.Forms.Button()
        Me.ImgPrcStep = New System.Windows.Forms.ImageList(Me.components)
        Me.ConxtMenuFileUpload = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.c1Process, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConxtMenuFileUpload.SuspendLayout()
        Me.SuspendLayout()
        '
        'c1Process
        '
        Me.c1Process.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.c1Process.AutoClipboard = True
        Me.c1Process.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.c1Process.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.c1Process.Location = New System.Drawing.Point(0, 0)
        Me.c1Process.Name = "c1Process"
        Me.c1Process.Rows.Count = 1
        Me.c1Process.Rows.DefaultSize = 18
        Me.c1Process.Size = New System.Drawing.Size(510, 234)
        Me.c1Process.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1Process.Styles"))
        Me.c1Process.TabIndex = 8
        '
        'btnStartProcess
        '
        Me.btnStartProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStartProcess.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStartProcess.Location = New System.Drawing.Point(435, 236)
        Me.btnStartProcess.Name = "btnStartProcess"
        Me.btnStartProcess.Size = New System.Drawing.Size(75, 23)
        Me.btnStartProcess.TabIndex = 9
        Me.btnStartProcess.Text = "&Start"
        Me.btnStartProcess.UseVisualStyleBackColor = True
        '
        'ImgPrcStep
        '
        Me.ImgPrcStep.ImageStream = CType(resources.GetObject("ImgPrcStep.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgPrcStep.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgPrcStep.Images.SetKeyName(0, "gear1.gif")
        Me.ImgPrcStep.Images.SetKeyName(1, "1103.png")
        Me.ImgPrcStep.Images.SetKeyName(2, "delete.ico")
        '
        'ConxtMenuFileUpload
        '
        Me.ConxtMenuFileUpload.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem})
        Me.ConxtMenuFileUpload.Name = "ConxtMenuFileUpload"
        Me.ConxtMenuFileUpload.Size = New System.Drawing.Size(125, 26)
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CSVToolStripMenuItem, Me.ExcelToolStripMenuItem})
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save As"
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = "CSVToolStripMenuItem"
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.CSVToolStripMenuItem.Text = "CSV"
        '
        'ExcelToolStripMenuItem
        '
        Me.ExcelToolStripMenuItem.Name = "ExcelToolStripMenuItem"
        Me.ExcelToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.ExcelToolStripMenuItem.Text = "Excel"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(323, 236)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmProcess
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(512, 262)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnStartProcess)
        Me.Controls.Add(Me.c1Process)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(352, 251)
        Me.Name = "frmProcess"
        Me.Text = "Process"
        CType(Me.c1Process, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConxtMenuFileUpload.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents c1Process As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnStartProcess As System.Windows.Forms.Button
    Friend WithEvents ImgPrcStep As System.Windows.Forms.ImageList
    Friend WithEvents ConxtMenuFileUpload As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
