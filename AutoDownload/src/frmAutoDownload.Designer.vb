<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoDownload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutoDownload))
        Me.cfgDownload = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblNoofDnlds = New System.Windows.Forms.Label()
        Me.lblNoofUploads = New System.Windows.Forms.Label()
        Me.ccbSegment = New CheckComboBoxTest.CheckedComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.cfgDownload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cfgDownload
        '
        Me.cfgDownload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cfgDownload.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgDownload.ColumnInfo = "3,1,0,0,0,85,Columns:0{Width:14;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Width:178;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Width:70;}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.cfgDownload.Location = New System.Drawing.Point(4, 36)
        Me.cfgDownload.Name = "cfgDownload"
        Me.cfgDownload.Rows.Count = 1
        Me.cfgDownload.Rows.DefaultSize = 17
        Me.cfgDownload.Rows.MinSize = 21
        Me.cfgDownload.Size = New System.Drawing.Size(684, 426)
        Me.cfgDownload.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgDownload.Styles"))
        Me.cfgDownload.TabIndex = 1
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Location = New System.Drawing.Point(611, 466)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 4
        Me.btnStart.Text = "&Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.Enabled = False
        Me.btnReset.Location = New System.Drawing.Point(537, 466)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 23)
        Me.btnReset.TabIndex = 3
        Me.btnReset.Text = "&Clear"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Location = New System.Drawing.Point(5, 13)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(70, 17)
        Me.chkAll.TabIndex = 0
        Me.chkAll.Text = "Select &All"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(2, 471)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblStatus.TabIndex = 2
        '
        'lblNoofDnlds
        '
        Me.lblNoofDnlds.AutoSize = True
        Me.lblNoofDnlds.Location = New System.Drawing.Point(269, 14)
        Me.lblNoofDnlds.Name = "lblNoofDnlds"
        Me.lblNoofDnlds.Size = New System.Drawing.Size(89, 13)
        Me.lblNoofDnlds.TabIndex = 5
        Me.lblNoofDnlds.Text = "No of Downloads"
        '
        'lblNoofUploads
        '
        Me.lblNoofUploads.AutoSize = True
        Me.lblNoofUploads.Location = New System.Drawing.Point(455, 14)
        Me.lblNoofUploads.Name = "lblNoofUploads"
        Me.lblNoofUploads.Size = New System.Drawing.Size(75, 13)
        Me.lblNoofUploads.TabIndex = 5
        Me.lblNoofUploads.Text = "No of Uploads"
        '
        'ccbSegment
        '
        Me.ccbSegment.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ccbSegment.CheckOnClick = True
        Me.ccbSegment.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.ccbSegment.DropDownHeight = 1
        Me.ccbSegment.FormattingEnabled = True
        Me.ccbSegment.IntegralHeight = False
        Me.ccbSegment.Location = New System.Drawing.Point(537, 10)
        Me.ccbSegment.Name = "ccbSegment"
        Me.ccbSegment.Size = New System.Drawing.Size(151, 21)
        Me.ccbSegment.TabIndex = 6
        Me.ccbSegment.ValueSeparator = ", "
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(483, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Segment"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(425, 466)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(93, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Downloads"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmAutoDownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(692, 492)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ccbSegment)
        Me.Controls.Add(Me.lblNoofUploads)
        Me.Controls.Add(Me.lblNoofDnlds)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.cfgDownload)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(700, 450)
        Me.Name = "frmAutoDownload"
        Me.Text = "Auto Download"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.cfgDownload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgDownload As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblNoofDnlds As System.Windows.Forms.Label
    Friend WithEvents lblNoofUploads As System.Windows.Forms.Label
    Friend WithEvents ccbSegment As CheckComboBoxTest.CheckedComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
