<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDisplayData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDisplayData))
        Me.cmbSelect = New System.Windows.Forms.ComboBox()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.c1fgDisplayData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlFind = New System.Windows.Forms.Panel()
        Me.btnHide = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnFind = New System.Windows.Forms.Button()
        Me.xtbFind = New xtb.xtb(Me.components)
        Me.lblFind = New System.Windows.Forms.Label()
        Me.cmnuFind = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuFind = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrevious = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.cmnuClntDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveCSV = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnShow = New System.Windows.Forms.Button()
        Me.mnuSaveTxt = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.c1fgDisplayData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFind.SuspendLayout()
        Me.cmnuFind.SuspendLayout()
        Me.cmnuClntDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbSelect
        '
        Me.cmbSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelect.FormattingEnabled = True
        Me.cmbSelect.Location = New System.Drawing.Point(182, 7)
        Me.cmbSelect.Name = "cmbSelect"
        Me.cmbSelect.Size = New System.Drawing.Size(209, 21)
        Me.cmbSelect.TabIndex = 1
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(12, 10)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(164, 13)
        Me.lblSelect.TabIndex = 0
        Me.lblSelect.Text = "SELECT LOG/Master TO DISPLAY"
        '
        'c1fgDisplayData
        '
        Me.c1fgDisplayData.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.c1fgDisplayData.Location = New System.Drawing.Point(10, 34)
        Me.c1fgDisplayData.Name = "c1fgDisplayData"
        Me.c1fgDisplayData.Rows.Count = 1
        Me.c1fgDisplayData.Rows.DefaultSize = 18
        Me.c1fgDisplayData.Size = New System.Drawing.Size(929, 381)
        Me.c1fgDisplayData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgDisplayData.Styles"))
        Me.c1fgDisplayData.TabIndex = 4
        '
        'btnClose
        '
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(884, 420)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(55, 23)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'pnlFind
        '
        Me.pnlFind.Controls.Add(Me.btnHide)
        Me.pnlFind.Controls.Add(Me.btnPrevious)
        Me.pnlFind.Controls.Add(Me.btnNext)
        Me.pnlFind.Controls.Add(Me.btnFind)
        Me.pnlFind.Controls.Add(Me.xtbFind)
        Me.pnlFind.Controls.Add(Me.lblFind)
        Me.pnlFind.Location = New System.Drawing.Point(10, 421)
        Me.pnlFind.Name = "pnlFind"
        Me.pnlFind.Size = New System.Drawing.Size(429, 23)
        Me.pnlFind.TabIndex = 5
        Me.pnlFind.Visible = False
        '
        'btnHide
        '
        Me.btnHide.BackgroundImage = CType(resources.GetObject("btnHide.BackgroundImage"), System.Drawing.Image)
        Me.btnHide.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnHide.Location = New System.Drawing.Point(398, 3)
        Me.btnHide.Name = "btnHide"
        Me.btnHide.Size = New System.Drawing.Size(18, 18)
        Me.btnHide.TabIndex = 5
        Me.btnHide.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.Enabled = False
        Me.btnPrevious.Location = New System.Drawing.Point(337, 0)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(55, 23)
        Me.btnPrevious.TabIndex = 4
        Me.btnPrevious.Text = "Prev"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(276, 0)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(55, 23)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "Next"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(215, 0)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(55, 23)
        Me.btnFind.TabIndex = 2
        Me.btnFind.Text = "Find"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'xtbFind
        '
        Me.xtbFind.Alignment = System.Windows.Forms.HorizontalAlignment.Left
        Me.xtbFind.AllowNegative = False
        Me.xtbFind.AllowSpaces = True
        Me.xtbFind.AllowSplChars = False
        Me.xtbFind.Appearance = System.Windows.Forms.TextBoxAppearance.Normal
        Me.xtbFind.AssocCtl = ""
        Me.xtbFind.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFind.BorderStyle1 = C1.Win.C1Input.Style3DEnum.Flat
        Me.xtbFind.CaseType = xtb.xtb.eCaseType.eUcase
        Me.xtbFind.DataType = xtb.xtb.eDataType.eAll
        Me.xtbFind.DateMask = "dd/mm/yyyy"
        Me.xtbFind.DecimalPlaces = CType(2, Short)
        Me.xtbFind.DefaultText = ""
        Me.xtbFind.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbFind.Editable = True
        Me.xtbFind.FieldName = ""
        Me.xtbFind.ForeColor = System.Drawing.Color.Gray
        Me.xtbFind.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFind.Location = New System.Drawing.Point(63, 1)
        Me.xtbFind.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbFind.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFind.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbFind.MaintainState = True
        Me.xtbFind.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbFind.Name = "xtbFind"
        Me.xtbFind.Persist = False
        Me.xtbFind.RangeMax = 0.0R
        Me.xtbFind.RangeMin = 0.0R
        Me.xtbFind.Required = True
        Me.xtbFind.SaveData = True
        Me.xtbFind.Size = New System.Drawing.Size(146, 21)
        Me.xtbFind.TabIndex = 1
        Me.xtbFind.TabOnReturnKey = True
        Me.xtbFind.Text = "Enter any input"
        Me.xtbFind.ValidData = False
        Me.xtbFind.ValidKeys = ""
        Me.xtbFind.ValidKeysData = Nothing
        '
        'lblFind
        '
        Me.lblFind.AutoSize = True
        Me.lblFind.Location = New System.Drawing.Point(-1, 4)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(60, 13)
        Me.lblFind.TabIndex = 0
        Me.lblFind.Text = "Find in Grid"
        '
        'cmnuFind
        '
        Me.cmnuFind.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFind, Me.mnuNext, Me.mnuPrevious})
        Me.cmnuFind.Name = "cmnuFind"
        Me.cmnuFind.Size = New System.Drawing.Size(161, 70)
        '
        'mnuFind
        '
        Me.mnuFind.Name = "mnuFind"
        Me.mnuFind.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuFind.Size = New System.Drawing.Size(160, 22)
        Me.mnuFind.Text = "Find"
        Me.mnuFind.Visible = False
        '
        'mnuNext
        '
        Me.mnuNext.Name = "mnuNext"
        Me.mnuNext.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNext.Size = New System.Drawing.Size(160, 22)
        Me.mnuNext.Text = "Next"
        Me.mnuNext.Visible = False
        '
        'mnuPrevious
        '
        Me.mnuPrevious.Name = "mnuPrevious"
        Me.mnuPrevious.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuPrevious.Size = New System.Drawing.Size(160, 22)
        Me.mnuPrevious.Text = "Previous"
        Me.mnuPrevious.Visible = False
        '
        'lblDetails
        '
        Me.lblDetails.AutoSize = True
        Me.lblDetails.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetails.ForeColor = System.Drawing.Color.Red
        Me.lblDetails.Location = New System.Drawing.Point(509, 10)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(13, 13)
        Me.lblDetails.TabIndex = 3
        Me.lblDetails.Text = "  "
        '
        'cmnuClntDisplay
        '
        Me.cmnuClntDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem})
        Me.cmnuClntDisplay.Name = "cmnuClntRealTime"
        Me.cmnuClntDisplay.Size = New System.Drawing.Size(153, 48)
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaveExcel, Me.mnuSaveCSV, Me.mnuSaveTxt})
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save  As"
        '
        'mnuSaveExcel
        '
        Me.mnuSaveExcel.Name = "mnuSaveExcel"
        Me.mnuSaveExcel.Size = New System.Drawing.Size(101, 22)
        Me.mnuSaveExcel.Text = "Excel"
        '
        'mnuSaveCSV
        '
        Me.mnuSaveCSV.Name = "mnuSaveCSV"
        Me.mnuSaveCSV.Size = New System.Drawing.Size(101, 22)
        Me.mnuSaveCSV.Text = "CSV"
        '
        'btnShow
        '
        Me.btnShow.Location = New System.Drawing.Point(408, 5)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(75, 23)
        Me.btnShow.TabIndex = 2
        Me.btnShow.Text = "Show"
        Me.btnShow.UseVisualStyleBackColor = True
        '
        'mnuSaveTxt
        '
        Me.mnuSaveTxt.Name = "mnuSaveTxt"
        Me.mnuSaveTxt.Size = New System.Drawing.Size(101, 22)
        Me.mnuSaveTxt.Text = "TEXT"
        '
        'frmDisplayData
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(947, 450)
        Me.ContextMenuStrip = Me.cmnuFind
        Me.Controls.Add(Me.cmbSelect)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.pnlFind)
        Me.Controls.Add(Me.c1fgDisplayData)
        Me.Controls.Add(Me.lblDetails)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDisplayData"
        Me.Text = " Display Data"
        CType(Me.c1fgDisplayData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFind.ResumeLayout(False)
        Me.pnlFind.PerformLayout()
        Me.cmnuFind.ResumeLayout(False)
        Me.cmnuClntDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents c1fgDisplayData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlFind As System.Windows.Forms.Panel
    Friend WithEvents btnHide As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents xtbFind As xtb.xtb
    Friend WithEvents lblFind As System.Windows.Forms.Label
    Friend WithEvents cmnuFind As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuFind As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrevious As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents cmnuClntDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnShow As System.Windows.Forms.Button
    Friend WithEvents mnuSaveCSV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveTxt As System.Windows.Forms.ToolStripMenuItem
End Class
