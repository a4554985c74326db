<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGridSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGridSettings))
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.lblBodyBackColor = New System.Windows.Forms.Label()
        Me.txtBodyBackColor = New System.Windows.Forms.TextBox()
        Me.lblBodyForeColor = New System.Windows.Forms.Label()
        Me.txtBodyForeColor = New System.Windows.Forms.TextBox()
        Me.pnlBody = New System.Windows.Forms.Panel()
        Me.btnBodyFont = New System.Windows.Forms.Button()
        Me.txtBodyFont = New System.Windows.Forms.TextBox()
        Me.lblBodyFont = New System.Windows.Forms.Label()
        Me.lblBodyProperties = New System.Windows.Forms.Label()
        Me.btnBodyForeColor = New System.Windows.Forms.Button()
        Me.btnBodyBackColor = New System.Windows.Forms.Button()
        Me.pnlResizng = New System.Windows.Forms.Panel()
        Me.cmbResizing = New System.Windows.Forms.ComboBox()
        Me.lblRowResizing = New System.Windows.Forms.Label()
        Me.chkPreview = New System.Windows.Forms.CheckBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.txtHeaderForeColor = New System.Windows.Forms.TextBox()
        Me.txtHeaderBackColor = New System.Windows.Forms.TextBox()
        Me.lblHeaderFont = New System.Windows.Forms.Label()
        Me.txtHeaderFont = New System.Windows.Forms.TextBox()
        Me.lblHeaderForeColor = New System.Windows.Forms.Label()
        Me.lblBackColor = New System.Windows.Forms.Label()
        Me.lblHeaderProperties = New System.Windows.Forms.Label()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.btnHeaderFont = New System.Windows.Forms.Button()
        Me.nudHdrLineThickness = New System.Windows.Forms.NumericUpDown()
        Me.btnHdrLineColor = New System.Windows.Forms.Button()
        Me.txtHdrLineColor = New System.Windows.Forms.TextBox()
        Me.lblHdrLineThickness = New System.Windows.Forms.Label()
        Me.lblHdrLineColor = New System.Windows.Forms.Label()
        Me.btnHeaderForeColor = New System.Windows.Forms.Button()
        Me.btnHeaderBackColor = New System.Windows.Forms.Button()
        Me.c1fgGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlGridLines = New System.Windows.Forms.Panel()
        Me.nudLineThickness = New System.Windows.Forms.NumericUpDown()
        Me.chkRowLines = New System.Windows.Forms.CheckBox()
        Me.btnLineColor = New System.Windows.Forms.Button()
        Me.txtLineColor = New System.Windows.Forms.TextBox()
        Me.lblLineThickness = New System.Windows.Forms.Label()
        Me.lblLineColor = New System.Windows.Forms.Label()
        Me.chkColLines = New System.Windows.Forms.CheckBox()
        Me.pnlUpDnColor = New System.Windows.Forms.Panel()
        Me.btnDnColor = New System.Windows.Forms.Button()
        Me.txtDnColor = New System.Windows.Forms.TextBox()
        Me.btnUpColor = New System.Windows.Forms.Button()
        Me.txtUpColor = New System.Windows.Forms.TextBox()
        Me.lblDnColor = New System.Windows.Forms.Label()
        Me.lblUpColor = New System.Windows.Forms.Label()
        Me.txtBodyBackColor_Alt = New System.Windows.Forms.TextBox()
        Me.btnBodyBackColor_Alt = New System.Windows.Forms.Button()
        Me.lblBodyBackColor_Alt = New System.Windows.Forms.Label()
        Me.pnlBody.SuspendLayout()
        Me.pnlResizng.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.nudHdrLineThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1fgGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGridLines.SuspendLayout()
        CType(Me.nudLineThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlUpDnColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Location = New System.Drawing.Point(18, 355)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(0)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(72, 21)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(89, 355)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 21)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnApply
        '
        Me.btnApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnApply.Enabled = False
        Me.btnApply.Location = New System.Drawing.Point(160, 355)
        Me.btnApply.Margin = New System.Windows.Forms.Padding(0)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(72, 21)
        Me.btnApply.TabIndex = 8
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'lblBodyBackColor
        '
        Me.lblBodyBackColor.AutoSize = True
        Me.lblBodyBackColor.Location = New System.Drawing.Point(11, 22)
        Me.lblBodyBackColor.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBodyBackColor.Name = "lblBodyBackColor"
        Me.lblBodyBackColor.Size = New System.Drawing.Size(57, 13)
        Me.lblBodyBackColor.TabIndex = 1
        Me.lblBodyBackColor.Text = "Back Color"
        '
        'txtBodyBackColor
        '
        Me.txtBodyBackColor.BackColor = System.Drawing.Color.Black
        Me.txtBodyBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBodyBackColor.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtBodyBackColor.Location = New System.Drawing.Point(88, 20)
        Me.txtBodyBackColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtBodyBackColor.Multiline = True
        Me.txtBodyBackColor.Name = "txtBodyBackColor"
        Me.txtBodyBackColor.ReadOnly = True
        Me.txtBodyBackColor.Size = New System.Drawing.Size(95, 17)
        Me.txtBodyBackColor.TabIndex = 2
        '
        'lblBodyForeColor
        '
        Me.lblBodyForeColor.AutoSize = True
        Me.lblBodyForeColor.Location = New System.Drawing.Point(11, 43)
        Me.lblBodyForeColor.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBodyForeColor.Name = "lblBodyForeColor"
        Me.lblBodyForeColor.Size = New System.Drawing.Size(57, 13)
        Me.lblBodyForeColor.TabIndex = 4
        Me.lblBodyForeColor.Text = "Fore Color"
        '
        'txtBodyForeColor
        '
        Me.txtBodyForeColor.BackColor = System.Drawing.Color.White
        Me.txtBodyForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBodyForeColor.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtBodyForeColor.Location = New System.Drawing.Point(88, 41)
        Me.txtBodyForeColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtBodyForeColor.Multiline = True
        Me.txtBodyForeColor.Name = "txtBodyForeColor"
        Me.txtBodyForeColor.ReadOnly = True
        Me.txtBodyForeColor.Size = New System.Drawing.Size(95, 17)
        Me.txtBodyForeColor.TabIndex = 5
        '
        'pnlBody
        '
        Me.pnlBody.Controls.Add(Me.btnBodyFont)
        Me.pnlBody.Controls.Add(Me.txtBodyFont)
        Me.pnlBody.Controls.Add(Me.lblBodyFont)
        Me.pnlBody.Controls.Add(Me.lblBodyProperties)
        Me.pnlBody.Controls.Add(Me.btnBodyForeColor)
        Me.pnlBody.Controls.Add(Me.lblBodyBackColor_Alt)
        Me.pnlBody.Controls.Add(Me.lblBodyBackColor)
        Me.pnlBody.Controls.Add(Me.btnBodyBackColor_Alt)
        Me.pnlBody.Controls.Add(Me.btnBodyBackColor)
        Me.pnlBody.Controls.Add(Me.txtBodyForeColor)
        Me.pnlBody.Controls.Add(Me.txtBodyBackColor_Alt)
        Me.pnlBody.Controls.Add(Me.lblBodyForeColor)
        Me.pnlBody.Controls.Add(Me.txtBodyBackColor)
        Me.pnlBody.Location = New System.Drawing.Point(4, 115)
        Me.pnlBody.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Size = New System.Drawing.Size(225, 106)
        Me.pnlBody.TabIndex = 1
        '
        'btnBodyFont
        '
        Me.btnBodyFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnBodyFont.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBodyFont.Location = New System.Drawing.Point(195, 60)
        Me.btnBodyFont.Margin = New System.Windows.Forms.Padding(0)
        Me.btnBodyFont.Name = "btnBodyFont"
        Me.btnBodyFont.Size = New System.Drawing.Size(26, 20)
        Me.btnBodyFont.TabIndex = 9
        Me.btnBodyFont.Text = "ab"
        Me.btnBodyFont.UseVisualStyleBackColor = False
        '
        'txtBodyFont
        '
        Me.txtBodyFont.BackColor = System.Drawing.Color.Azure
        Me.txtBodyFont.Enabled = False
        Me.txtBodyFont.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBodyFont.Location = New System.Drawing.Point(88, 61)
        Me.txtBodyFont.Margin = New System.Windows.Forms.Padding(0)
        Me.txtBodyFont.Multiline = True
        Me.txtBodyFont.Name = "txtBodyFont"
        Me.txtBodyFont.ReadOnly = True
        Me.txtBodyFont.Size = New System.Drawing.Size(95, 20)
        Me.txtBodyFont.TabIndex = 8
        '
        'lblBodyFont
        '
        Me.lblBodyFont.AutoSize = True
        Me.lblBodyFont.Location = New System.Drawing.Point(11, 64)
        Me.lblBodyFont.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBodyFont.Name = "lblBodyFont"
        Me.lblBodyFont.Size = New System.Drawing.Size(29, 13)
        Me.lblBodyFont.TabIndex = 7
        Me.lblBodyFont.Text = "Font"
        '
        'lblBodyProperties
        '
        Me.lblBodyProperties.AutoSize = True
        Me.lblBodyProperties.BackColor = System.Drawing.Color.Azure
        Me.lblBodyProperties.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBodyProperties.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblBodyProperties.Location = New System.Drawing.Point(3, 0)
        Me.lblBodyProperties.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBodyProperties.Name = "lblBodyProperties"
        Me.lblBodyProperties.Size = New System.Drawing.Size(114, 13)
        Me.lblBodyProperties.TabIndex = 0
        Me.lblBodyProperties.Text = "Content Properties"
        '
        'btnBodyForeColor
        '
        Me.btnBodyForeColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnBodyForeColor.Image = CType(resources.GetObject("btnBodyForeColor.Image"), System.Drawing.Image)
        Me.btnBodyForeColor.Location = New System.Drawing.Point(195, 39)
        Me.btnBodyForeColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnBodyForeColor.Name = "btnBodyForeColor"
        Me.btnBodyForeColor.Size = New System.Drawing.Size(26, 20)
        Me.btnBodyForeColor.TabIndex = 6
        Me.btnBodyForeColor.UseVisualStyleBackColor = False
        '
        'btnBodyBackColor
        '
        Me.btnBodyBackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnBodyBackColor.Image = CType(resources.GetObject("btnBodyBackColor.Image"), System.Drawing.Image)
        Me.btnBodyBackColor.Location = New System.Drawing.Point(195, 18)
        Me.btnBodyBackColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnBodyBackColor.Name = "btnBodyBackColor"
        Me.btnBodyBackColor.Size = New System.Drawing.Size(26, 20)
        Me.btnBodyBackColor.TabIndex = 3
        Me.btnBodyBackColor.UseVisualStyleBackColor = False
        '
        'pnlResizng
        '
        Me.pnlResizng.Controls.Add(Me.cmbResizing)
        Me.pnlResizng.Controls.Add(Me.lblRowResizing)
        Me.pnlResizng.Location = New System.Drawing.Point(4, 302)
        Me.pnlResizng.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlResizng.Name = "pnlResizng"
        Me.pnlResizng.Size = New System.Drawing.Size(225, 28)
        Me.pnlResizng.TabIndex = 3
        '
        'cmbResizing
        '
        Me.cmbResizing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbResizing.FormattingEnabled = True
        Me.cmbResizing.Items.AddRange(New Object() {"None", "Columns", "Rows", "Both"})
        Me.cmbResizing.Location = New System.Drawing.Point(96, 3)
        Me.cmbResizing.Margin = New System.Windows.Forms.Padding(0)
        Me.cmbResizing.Name = "cmbResizing"
        Me.cmbResizing.Size = New System.Drawing.Size(129, 21)
        Me.cmbResizing.TabIndex = 1
        Me.cmbResizing.Tag = ""
        '
        'lblRowResizing
        '
        Me.lblRowResizing.AutoSize = True
        Me.lblRowResizing.Location = New System.Drawing.Point(2, 6)
        Me.lblRowResizing.Margin = New System.Windows.Forms.Padding(0)
        Me.lblRowResizing.Name = "lblRowResizing"
        Me.lblRowResizing.Size = New System.Drawing.Size(74, 13)
        Me.lblRowResizing.TabIndex = 0
        Me.lblRowResizing.Text = "Allow Resizing"
        '
        'chkPreview
        '
        Me.chkPreview.AutoSize = True
        Me.chkPreview.Checked = True
        Me.chkPreview.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPreview.Location = New System.Drawing.Point(7, 334)
        Me.chkPreview.Margin = New System.Windows.Forms.Padding(0)
        Me.chkPreview.Name = "chkPreview"
        Me.chkPreview.Size = New System.Drawing.Size(64, 17)
        Me.chkPreview.TabIndex = 4
        Me.chkPreview.Text = "Preview"
        Me.chkPreview.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnReset.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnReset.Location = New System.Drawing.Point(160, 333)
        Me.btnReset.Margin = New System.Windows.Forms.Padding(0)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(72, 21)
        Me.btnReset.TabIndex = 5
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = False
        '
        'txtHeaderForeColor
        '
        Me.txtHeaderForeColor.BackColor = System.Drawing.Color.White
        Me.txtHeaderForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHeaderForeColor.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtHeaderForeColor.Location = New System.Drawing.Point(88, 40)
        Me.txtHeaderForeColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtHeaderForeColor.Multiline = True
        Me.txtHeaderForeColor.Name = "txtHeaderForeColor"
        Me.txtHeaderForeColor.ReadOnly = True
        Me.txtHeaderForeColor.Size = New System.Drawing.Size(95, 17)
        Me.txtHeaderForeColor.TabIndex = 4
        '
        'txtHeaderBackColor
        '
        Me.txtHeaderBackColor.BackColor = System.Drawing.Color.Brown
        Me.txtHeaderBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHeaderBackColor.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtHeaderBackColor.Location = New System.Drawing.Point(88, 20)
        Me.txtHeaderBackColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtHeaderBackColor.Multiline = True
        Me.txtHeaderBackColor.Name = "txtHeaderBackColor"
        Me.txtHeaderBackColor.ReadOnly = True
        Me.txtHeaderBackColor.Size = New System.Drawing.Size(95, 17)
        Me.txtHeaderBackColor.TabIndex = 1
        '
        'lblHeaderFont
        '
        Me.lblHeaderFont.AutoSize = True
        Me.lblHeaderFont.Location = New System.Drawing.Point(22, 64)
        Me.lblHeaderFont.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHeaderFont.Name = "lblHeaderFont"
        Me.lblHeaderFont.Size = New System.Drawing.Size(29, 13)
        Me.lblHeaderFont.TabIndex = 6
        Me.lblHeaderFont.Text = "Font"
        '
        'txtHeaderFont
        '
        Me.txtHeaderFont.BackColor = System.Drawing.Color.Azure
        Me.txtHeaderFont.Enabled = False
        Me.txtHeaderFont.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHeaderFont.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtHeaderFont.HideSelection = False
        Me.txtHeaderFont.Location = New System.Drawing.Point(88, 61)
        Me.txtHeaderFont.Margin = New System.Windows.Forms.Padding(0)
        Me.txtHeaderFont.Name = "txtHeaderFont"
        Me.txtHeaderFont.ReadOnly = True
        Me.txtHeaderFont.Size = New System.Drawing.Size(95, 21)
        Me.txtHeaderFont.TabIndex = 7
        '
        'lblHeaderForeColor
        '
        Me.lblHeaderForeColor.AutoSize = True
        Me.lblHeaderForeColor.Location = New System.Drawing.Point(22, 42)
        Me.lblHeaderForeColor.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHeaderForeColor.Name = "lblHeaderForeColor"
        Me.lblHeaderForeColor.Size = New System.Drawing.Size(57, 13)
        Me.lblHeaderForeColor.TabIndex = 3
        Me.lblHeaderForeColor.Text = "Fore Color"
        '
        'lblBackColor
        '
        Me.lblBackColor.AutoSize = True
        Me.lblBackColor.Location = New System.Drawing.Point(22, 22)
        Me.lblBackColor.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBackColor.Name = "lblBackColor"
        Me.lblBackColor.Size = New System.Drawing.Size(57, 13)
        Me.lblBackColor.TabIndex = 0
        Me.lblBackColor.Text = "Back Color"
        '
        'lblHeaderProperties
        '
        Me.lblHeaderProperties.AutoSize = True
        Me.lblHeaderProperties.BackColor = System.Drawing.Color.Azure
        Me.lblHeaderProperties.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderProperties.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblHeaderProperties.Location = New System.Drawing.Point(3, 0)
        Me.lblHeaderProperties.Margin = New System.Windows.Forms.Padding(0)
        Me.lblHeaderProperties.Name = "lblHeaderProperties"
        Me.lblHeaderProperties.Size = New System.Drawing.Size(110, 13)
        Me.lblHeaderProperties.TabIndex = 0
        Me.lblHeaderProperties.Text = "Header Properties"
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.btnHeaderFont)
        Me.pnlHeader.Controls.Add(Me.nudHdrLineThickness)
        Me.pnlHeader.Controls.Add(Me.btnHdrLineColor)
        Me.pnlHeader.Controls.Add(Me.txtHdrLineColor)
        Me.pnlHeader.Controls.Add(Me.lblHdrLineThickness)
        Me.pnlHeader.Controls.Add(Me.lblHdrLineColor)
        Me.pnlHeader.Controls.Add(Me.lblHeaderProperties)
        Me.pnlHeader.Controls.Add(Me.lblBackColor)
        Me.pnlHeader.Controls.Add(Me.lblHeaderForeColor)
        Me.pnlHeader.Controls.Add(Me.txtHeaderFont)
        Me.pnlHeader.Controls.Add(Me.lblHeaderFont)
        Me.pnlHeader.Controls.Add(Me.txtHeaderBackColor)
        Me.pnlHeader.Controls.Add(Me.txtHeaderForeColor)
        Me.pnlHeader.Controls.Add(Me.btnHeaderForeColor)
        Me.pnlHeader.Controls.Add(Me.btnHeaderBackColor)
        Me.pnlHeader.Location = New System.Drawing.Point(4, 2)
        Me.pnlHeader.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(225, 113)
        Me.pnlHeader.TabIndex = 0
        '
        'btnHeaderFont
        '
        Me.btnHeaderFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnHeaderFont.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHeaderFont.Location = New System.Drawing.Point(195, 60)
        Me.btnHeaderFont.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHeaderFont.Name = "btnHeaderFont"
        Me.btnHeaderFont.Size = New System.Drawing.Size(26, 20)
        Me.btnHeaderFont.TabIndex = 8
        Me.btnHeaderFont.Text = "ab"
        Me.btnHeaderFont.UseVisualStyleBackColor = False
        '
        'nudHdrLineThickness
        '
        Me.nudHdrLineThickness.Location = New System.Drawing.Point(179, 87)
        Me.nudHdrLineThickness.Name = "nudHdrLineThickness"
        Me.nudHdrLineThickness.Size = New System.Drawing.Size(44, 21)
        Me.nudHdrLineThickness.TabIndex = 13
        Me.nudHdrLineThickness.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'btnHdrLineColor
        '
        Me.btnHdrLineColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnHdrLineColor.Image = CType(resources.GetObject("btnHdrLineColor.Image"), System.Drawing.Image)
        Me.btnHdrLineColor.Location = New System.Drawing.Point(96, 85)
        Me.btnHdrLineColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHdrLineColor.Name = "btnHdrLineColor"
        Me.btnHdrLineColor.Size = New System.Drawing.Size(26, 20)
        Me.btnHdrLineColor.TabIndex = 11
        Me.btnHdrLineColor.Text = "..."
        Me.btnHdrLineColor.UseVisualStyleBackColor = False
        '
        'txtHdrLineColor
        '
        Me.txtHdrLineColor.BackColor = System.Drawing.Color.White
        Me.txtHdrLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHdrLineColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtHdrLineColor.Location = New System.Drawing.Point(75, 87)
        Me.txtHdrLineColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtHdrLineColor.Multiline = True
        Me.txtHdrLineColor.Name = "txtHdrLineColor"
        Me.txtHdrLineColor.ReadOnly = True
        Me.txtHdrLineColor.Size = New System.Drawing.Size(20, 17)
        Me.txtHdrLineColor.TabIndex = 10
        '
        'lblHdrLineThickness
        '
        Me.lblHdrLineThickness.AutoSize = True
        Me.lblHdrLineThickness.Location = New System.Drawing.Point(129, 89)
        Me.lblHdrLineThickness.Name = "lblHdrLineThickness"
        Me.lblHdrLineThickness.Size = New System.Drawing.Size(53, 13)
        Me.lblHdrLineThickness.TabIndex = 12
        Me.lblHdrLineThickness.Text = "Thickness"
        '
        'lblHdrLineColor
        '
        Me.lblHdrLineColor.AutoSize = True
        Me.lblHdrLineColor.Location = New System.Drawing.Point(22, 89)
        Me.lblHdrLineColor.Name = "lblHdrLineColor"
        Me.lblHdrLineColor.Size = New System.Drawing.Size(54, 13)
        Me.lblHdrLineColor.TabIndex = 9
        Me.lblHdrLineColor.Text = "Line Color"
        '
        'btnHeaderForeColor
        '
        Me.btnHeaderForeColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnHeaderForeColor.Image = CType(resources.GetObject("btnHeaderForeColor.Image"), System.Drawing.Image)
        Me.btnHeaderForeColor.Location = New System.Drawing.Point(195, 38)
        Me.btnHeaderForeColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHeaderForeColor.Name = "btnHeaderForeColor"
        Me.btnHeaderForeColor.Size = New System.Drawing.Size(26, 20)
        Me.btnHeaderForeColor.TabIndex = 5
        Me.btnHeaderForeColor.UseVisualStyleBackColor = False
        '
        'btnHeaderBackColor
        '
        Me.btnHeaderBackColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnHeaderBackColor.Image = CType(resources.GetObject("btnHeaderBackColor.Image"), System.Drawing.Image)
        Me.btnHeaderBackColor.Location = New System.Drawing.Point(195, 18)
        Me.btnHeaderBackColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHeaderBackColor.Name = "btnHeaderBackColor"
        Me.btnHeaderBackColor.Size = New System.Drawing.Size(26, 20)
        Me.btnHeaderBackColor.TabIndex = 2
        Me.btnHeaderBackColor.Text = "..."
        Me.btnHeaderBackColor.UseVisualStyleBackColor = False
        '
        'c1fgGrid
        '
        Me.c1fgGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Both
        Me.c1fgGrid.AllowEditing = False
        Me.c1fgGrid.BackColor = System.Drawing.SystemColors.WindowText
        Me.c1fgGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.c1fgGrid.ColumnInfo = resources.GetString("c1fgGrid.ColumnInfo")
        Me.c1fgGrid.ForeColor = System.Drawing.SystemColors.Window
        Me.c1fgGrid.Location = New System.Drawing.Point(9, 382)
        Me.c1fgGrid.Name = "c1fgGrid"
        Me.c1fgGrid.Rows.DefaultSize = 18
        Me.c1fgGrid.Size = New System.Drawing.Size(219, 168)
        Me.c1fgGrid.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgGrid.Styles"))
        Me.c1fgGrid.TabIndex = 9
        '
        'pnlGridLines
        '
        Me.pnlGridLines.Controls.Add(Me.nudLineThickness)
        Me.pnlGridLines.Controls.Add(Me.chkRowLines)
        Me.pnlGridLines.Controls.Add(Me.btnLineColor)
        Me.pnlGridLines.Controls.Add(Me.txtLineColor)
        Me.pnlGridLines.Controls.Add(Me.lblLineThickness)
        Me.pnlGridLines.Controls.Add(Me.lblLineColor)
        Me.pnlGridLines.Controls.Add(Me.chkColLines)
        Me.pnlGridLines.Location = New System.Drawing.Point(3, 255)
        Me.pnlGridLines.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlGridLines.Name = "pnlGridLines"
        Me.pnlGridLines.Size = New System.Drawing.Size(225, 44)
        Me.pnlGridLines.TabIndex = 2
        '
        'nudLineThickness
        '
        Me.nudLineThickness.Location = New System.Drawing.Point(181, 20)
        Me.nudLineThickness.Name = "nudLineThickness"
        Me.nudLineThickness.Size = New System.Drawing.Size(44, 21)
        Me.nudLineThickness.TabIndex = 0
        Me.nudLineThickness.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'chkRowLines
        '
        Me.chkRowLines.AutoSize = True
        Me.chkRowLines.Location = New System.Drawing.Point(128, 3)
        Me.chkRowLines.Name = "chkRowLines"
        Me.chkRowLines.Size = New System.Drawing.Size(103, 17)
        Me.chkRowLines.TabIndex = 2
        Me.chkRowLines.Text = "Show Row Lines"
        Me.chkRowLines.UseVisualStyleBackColor = True
        '
        'btnLineColor
        '
        Me.btnLineColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnLineColor.Image = CType(resources.GetObject("btnLineColor.Image"), System.Drawing.Image)
        Me.btnLineColor.Location = New System.Drawing.Point(77, 21)
        Me.btnLineColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnLineColor.Name = "btnLineColor"
        Me.btnLineColor.Size = New System.Drawing.Size(26, 20)
        Me.btnLineColor.TabIndex = 5
        Me.btnLineColor.Text = "..."
        Me.btnLineColor.UseVisualStyleBackColor = False
        '
        'txtLineColor
        '
        Me.txtLineColor.BackColor = System.Drawing.Color.White
        Me.txtLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLineColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.txtLineColor.Location = New System.Drawing.Point(56, 23)
        Me.txtLineColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtLineColor.Multiline = True
        Me.txtLineColor.Name = "txtLineColor"
        Me.txtLineColor.ReadOnly = True
        Me.txtLineColor.Size = New System.Drawing.Size(20, 17)
        Me.txtLineColor.TabIndex = 4
        '
        'lblLineThickness
        '
        Me.lblLineThickness.AutoSize = True
        Me.lblLineThickness.Location = New System.Drawing.Point(123, 25)
        Me.lblLineThickness.Name = "lblLineThickness"
        Me.lblLineThickness.Size = New System.Drawing.Size(53, 13)
        Me.lblLineThickness.TabIndex = 6
        Me.lblLineThickness.Text = "Thickness"
        '
        'lblLineColor
        '
        Me.lblLineColor.AutoSize = True
        Me.lblLineColor.Location = New System.Drawing.Point(3, 25)
        Me.lblLineColor.Name = "lblLineColor"
        Me.lblLineColor.Size = New System.Drawing.Size(54, 13)
        Me.lblLineColor.TabIndex = 3
        Me.lblLineColor.Text = "Line Color"
        '
        'chkColLines
        '
        Me.chkColLines.AutoSize = True
        Me.chkColLines.Location = New System.Drawing.Point(5, 3)
        Me.chkColLines.Name = "chkColLines"
        Me.chkColLines.Size = New System.Drawing.Size(117, 17)
        Me.chkColLines.TabIndex = 1
        Me.chkColLines.Text = "Show Column Lines"
        Me.chkColLines.UseVisualStyleBackColor = True
        '
        'pnlUpDnColor
        '
        Me.pnlUpDnColor.Controls.Add(Me.btnDnColor)
        Me.pnlUpDnColor.Controls.Add(Me.txtDnColor)
        Me.pnlUpDnColor.Controls.Add(Me.btnUpColor)
        Me.pnlUpDnColor.Controls.Add(Me.txtUpColor)
        Me.pnlUpDnColor.Controls.Add(Me.lblDnColor)
        Me.pnlUpDnColor.Controls.Add(Me.lblUpColor)
        Me.pnlUpDnColor.Location = New System.Drawing.Point(4, 224)
        Me.pnlUpDnColor.Name = "pnlUpDnColor"
        Me.pnlUpDnColor.Size = New System.Drawing.Size(225, 28)
        Me.pnlUpDnColor.TabIndex = 30
        '
        'btnDnColor
        '
        Me.btnDnColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnDnColor.Image = CType(resources.GetObject("btnDnColor.Image"), System.Drawing.Image)
        Me.btnDnColor.Location = New System.Drawing.Point(195, 4)
        Me.btnDnColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDnColor.Name = "btnDnColor"
        Me.btnDnColor.Size = New System.Drawing.Size(26, 20)
        Me.btnDnColor.TabIndex = 35
        Me.btnDnColor.Text = "..."
        Me.btnDnColor.UseVisualStyleBackColor = False
        '
        'txtDnColor
        '
        Me.txtDnColor.BackColor = System.Drawing.Color.Red
        Me.txtDnColor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDnColor.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtDnColor.Location = New System.Drawing.Point(170, 6)
        Me.txtDnColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDnColor.Multiline = True
        Me.txtDnColor.Name = "txtDnColor"
        Me.txtDnColor.Size = New System.Drawing.Size(20, 17)
        Me.txtDnColor.TabIndex = 34
        '
        'btnUpColor
        '
        Me.btnUpColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnUpColor.Image = CType(resources.GetObject("btnUpColor.Image"), System.Drawing.Image)
        Me.btnUpColor.Location = New System.Drawing.Point(76, 4)
        Me.btnUpColor.Margin = New System.Windows.Forms.Padding(0)
        Me.btnUpColor.Name = "btnUpColor"
        Me.btnUpColor.Size = New System.Drawing.Size(26, 20)
        Me.btnUpColor.TabIndex = 33
        Me.btnUpColor.Text = "..."
        Me.btnUpColor.UseVisualStyleBackColor = False
        '
        'txtUpColor
        '
        Me.txtUpColor.BackColor = System.Drawing.Color.Green
        Me.txtUpColor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtUpColor.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtUpColor.Location = New System.Drawing.Point(51, 6)
        Me.txtUpColor.Margin = New System.Windows.Forms.Padding(0)
        Me.txtUpColor.Multiline = True
        Me.txtUpColor.Name = "txtUpColor"
        Me.txtUpColor.Size = New System.Drawing.Size(20, 17)
        Me.txtUpColor.TabIndex = 21
        '
        'lblDnColor
        '
        Me.lblDnColor.AutoSize = True
        Me.lblDnColor.Location = New System.Drawing.Point(111, 8)
        Me.lblDnColor.Name = "lblDnColor"
        Me.lblDnColor.Size = New System.Drawing.Size(62, 13)
        Me.lblDnColor.TabIndex = 31
        Me.lblDnColor.Text = "Down Color"
        '
        'lblUpColor
        '
        Me.lblUpColor.AutoSize = True
        Me.lblUpColor.Font = New System.Drawing.Font("Tahoma", 7.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpColor.Location = New System.Drawing.Point(3, 8)
        Me.lblUpColor.Name = "lblUpColor"
        Me.lblUpColor.Size = New System.Drawing.Size(46, 12)
        Me.lblUpColor.TabIndex = 32
        Me.lblUpColor.Text = "Up Color"
        '
        'txtBodyBackColor_Alt
        '
        Me.txtBodyBackColor_Alt.BackColor = System.Drawing.Color.Black
        Me.txtBodyBackColor_Alt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBodyBackColor_Alt.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.txtBodyBackColor_Alt.Location = New System.Drawing.Point(88, 82)
        Me.txtBodyBackColor_Alt.Margin = New System.Windows.Forms.Padding(0)
        Me.txtBodyBackColor_Alt.Multiline = True
        Me.txtBodyBackColor_Alt.Name = "txtBodyBackColor_Alt"
        Me.txtBodyBackColor_Alt.ReadOnly = True
        Me.txtBodyBackColor_Alt.Size = New System.Drawing.Size(95, 17)
        Me.txtBodyBackColor_Alt.TabIndex = 2
        '
        'btnBodyBackColor_Alt
        '
        Me.btnBodyBackColor_Alt.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnBodyBackColor_Alt.Image = CType(resources.GetObject("btnBodyBackColor_Alt.Image"), System.Drawing.Image)
        Me.btnBodyBackColor_Alt.Location = New System.Drawing.Point(195, 80)
        Me.btnBodyBackColor_Alt.Margin = New System.Windows.Forms.Padding(0)
        Me.btnBodyBackColor_Alt.Name = "btnBodyBackColor_Alt"
        Me.btnBodyBackColor_Alt.Size = New System.Drawing.Size(26, 20)
        Me.btnBodyBackColor_Alt.TabIndex = 3
        Me.btnBodyBackColor_Alt.UseVisualStyleBackColor = False
        '
        'lblBodyBackColor_Alt
        '
        Me.lblBodyBackColor_Alt.AutoSize = True
        Me.lblBodyBackColor_Alt.Location = New System.Drawing.Point(11, 84)
        Me.lblBodyBackColor_Alt.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBodyBackColor_Alt.Name = "lblBodyBackColor_Alt"
        Me.lblBodyBackColor_Alt.Size = New System.Drawing.Size(73, 13)
        Me.lblBodyBackColor_Alt.TabIndex = 1
        Me.lblBodyBackColor_Alt.Text = "Alt Back Color"
        '
        'frmGridSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(232, 555)
        Me.Controls.Add(Me.pnlUpDnColor)
        Me.Controls.Add(Me.pnlGridLines)
        Me.Controls.Add(Me.c1fgGrid)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.chkPreview)
        Me.Controls.Add(Me.pnlResizng)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmGridSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Grid Settings"
        Me.pnlBody.ResumeLayout(False)
        Me.pnlBody.PerformLayout()
        Me.pnlResizng.ResumeLayout(False)
        Me.pnlResizng.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.nudHdrLineThickness, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1fgGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGridLines.ResumeLayout(False)
        Me.pnlGridLines.PerformLayout()
        CType(Me.nudLineThickness, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlUpDnColor.ResumeLayout(False)
        Me.pnlUpDnColor.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents lblBodyBackColor As System.Windows.Forms.Label
    Friend WithEvents txtBodyBackColor As System.Windows.Forms.TextBox
    Friend WithEvents btnBodyBackColor As System.Windows.Forms.Button
    Friend WithEvents lblBodyForeColor As System.Windows.Forms.Label
    Friend WithEvents txtBodyForeColor As System.Windows.Forms.TextBox
    Friend WithEvents btnBodyForeColor As System.Windows.Forms.Button
    Friend WithEvents pnlBody As System.Windows.Forms.Panel
    Friend WithEvents lblBodyProperties As System.Windows.Forms.Label
    Friend WithEvents btnBodyFont As System.Windows.Forms.Button
    Friend WithEvents txtBodyFont As System.Windows.Forms.TextBox
    Friend WithEvents lblBodyFont As System.Windows.Forms.Label
    Friend WithEvents pnlResizng As System.Windows.Forms.Panel
    Friend WithEvents lblRowResizing As System.Windows.Forms.Label
    Friend WithEvents chkPreview As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents cmbResizing As System.Windows.Forms.ComboBox
    Friend WithEvents btnHeaderBackColor As System.Windows.Forms.Button
    Friend WithEvents btnHeaderForeColor As System.Windows.Forms.Button
    Friend WithEvents txtHeaderForeColor As System.Windows.Forms.TextBox
    Friend WithEvents txtHeaderBackColor As System.Windows.Forms.TextBox
    Friend WithEvents lblHeaderFont As System.Windows.Forms.Label
    Friend WithEvents txtHeaderFont As System.Windows.Forms.TextBox
    Friend WithEvents lblHeaderForeColor As System.Windows.Forms.Label
    Friend WithEvents lblBackColor As System.Windows.Forms.Label
    Friend WithEvents lblHeaderProperties As System.Windows.Forms.Label
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents c1fgGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlGridLines As System.Windows.Forms.Panel
    Friend WithEvents pnlUpDnColor As System.Windows.Forms.Panel
    Friend WithEvents lblDnColor As System.Windows.Forms.Label
    Friend WithEvents lblUpColor As System.Windows.Forms.Label
    Friend WithEvents btnDnColor As System.Windows.Forms.Button
    Friend WithEvents txtDnColor As System.Windows.Forms.TextBox
    Friend WithEvents btnUpColor As System.Windows.Forms.Button
    Friend WithEvents txtUpColor As System.Windows.Forms.TextBox
    Friend WithEvents chkRowLines As System.Windows.Forms.CheckBox
    Friend WithEvents btnLineColor As System.Windows.Forms.Button
    Friend WithEvents txtLineColor As System.Windows.Forms.TextBox
    Friend WithEvents lblLineColor As System.Windows.Forms.Label
    Friend WithEvents chkColLines As System.Windows.Forms.CheckBox
    Friend WithEvents nudLineThickness As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblLineThickness As System.Windows.Forms.Label
    Friend WithEvents nudHdrLineThickness As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnHdrLineColor As System.Windows.Forms.Button
    Friend WithEvents txtHdrLineColor As System.Windows.Forms.TextBox
    Friend WithEvents lblHdrLineThickness As System.Windows.Forms.Label
    Friend WithEvents lblHdrLineColor As System.Windows.Forms.Label
    Friend WithEvents btnHeaderFont As System.Windows.Forms.Button
    Friend WithEvents lblBodyBackColor_Alt As System.Windows.Forms.Label
    Friend WithEvents btnBodyBackColor_Alt As System.Windows.Forms.Button
    Friend WithEvents txtBodyBackColor_Alt As System.Windows.Forms.TextBox
End Class
