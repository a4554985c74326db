<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearch))
        Me.xtbCodeName = New xtb.xtb(Me.components)
        Me.cmbTableName = New System.Windows.Forms.ComboBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblCodeName = New System.Windows.Forms.Label()
        Me.lblTableName = New System.Windows.Forms.Label()
        Me.c1fgSearchData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmnuClntDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.c1fgSearchData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuClntDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'xtbCodeName
        '
        Me.xtbCodeName.Alignment = xtb.xtb.eAlignment.Left
        Me.xtbCodeName.AllowNegative = False
        Me.xtbCodeName.AllowSpaces = True
        Me.xtbCodeName.AllowSplChars = False
        Me.xtbCodeName.Appearance = xtb.xtb.eAppearance.Standard
        Me.xtbCodeName.AssocCtl = ""
        Me.xtbCodeName.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbCodeName.BorderStyle1 = xtb.xtb.eBorderStyle.Flat3D
        Me.xtbCodeName.CaseType = xtb.xtb.eCaseType.Normal
        Me.xtbCodeName.CausesValidation = False
        Me.xtbCodeName.DataType = xtb.xtb.eDataType.Text
        Me.xtbCodeName.DateMask = "dd/mm/yyyy"
        Me.xtbCodeName.DecimalPlaces = CType(2, Short)
        Me.xtbCodeName.DefaultText = ""
        Me.xtbCodeName.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbCodeName.Editable = True
        Me.xtbCodeName.FieldName = ""
        Me.xtbCodeName.ForeColor = System.Drawing.Color.Black
        Me.xtbCodeName.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbCodeName.Location = New System.Drawing.Point(92, 12)
        Me.xtbCodeName.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbCodeName.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbCodeName.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbCodeName.MaintainState = True
        Me.xtbCodeName.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbCodeName.Name = "xtbCodeName"
        Me.xtbCodeName.Persist = False
        Me.xtbCodeName.RangeMax = 0.0R
        Me.xtbCodeName.RangeMin = 0.0R
        Me.xtbCodeName.Required = True
        Me.xtbCodeName.SaveData = True
        Me.xtbCodeName.Size = New System.Drawing.Size(100, 21)
        Me.xtbCodeName.TabIndex = 0
        Me.xtbCodeName.TabOnReturnKey = True
        Me.xtbCodeName.ValidData = True
        Me.xtbCodeName.ValidKeys = ""
        Me.xtbCodeName.ValidKeysData = CType(Nothing, String())
        '
        'cmbTableName
        '
        Me.cmbTableName.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.cmbTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTableName.FormattingEnabled = True
        Me.cmbTableName.Location = New System.Drawing.Point(284, 11)
        Me.cmbTableName.MaxLength = 20
        Me.cmbTableName.Name = "cmbTableName"
        Me.cmbTableName.Size = New System.Drawing.Size(165, 21)
        Me.cmbTableName.TabIndex = 1
        '
        'btnSearch
        '
        Me.btnSearch.Enabled = False
        Me.btnSearch.Location = New System.Drawing.Point(459, 11)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lblCodeName
        '
        Me.lblCodeName.AutoSize = True
        Me.lblCodeName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeName.Location = New System.Drawing.Point(14, 16)
        Me.lblCodeName.Name = "lblCodeName"
        Me.lblCodeName.Size = New System.Drawing.Size(73, 13)
        Me.lblCodeName.TabIndex = 25
        Me.lblCodeName.Text = "Code/Name"
        '
        'lblTableName
        '
        Me.lblTableName.AutoSize = True
        Me.lblTableName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTableName.Location = New System.Drawing.Point(204, 15)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(76, 13)
        Me.lblTableName.TabIndex = 26
        Me.lblTableName.Text = "Source Data"
        '
        'c1fgSearchData
        '
        Me.c1fgSearchData.ColumnInfo = "7,0,0,0,0,90,Columns:"
        Me.c1fgSearchData.Location = New System.Drawing.Point(0, 45)
        Me.c1fgSearchData.Name = "c1fgSearchData"
        Me.c1fgSearchData.Rows.Count = 1
        Me.c1fgSearchData.Rows.DefaultSize = 18
        Me.c1fgSearchData.Size = New System.Drawing.Size(939, 368)
        Me.c1fgSearchData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgSearchData.Styles"))
        Me.c1fgSearchData.TabIndex = 3
        '
        'cmnuClntDisplay
        '
        Me.cmnuClntDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem})
        Me.cmnuClntDisplay.Name = "cmnuClntRealTime"
        Me.cmnuClntDisplay.Size = New System.Drawing.Size(128, 26)
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaveExcel})
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save  As"
        '
        'mnuSaveExcel
        '
        Me.mnuSaveExcel.Name = "mnuSaveExcel"
        Me.mnuSaveExcel.Size = New System.Drawing.Size(152, 22)
        Me.mnuSaveExcel.Text = "Excel"
        '
        'btnClose
        '
        Me.btnClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnClose.Location = New System.Drawing.Point(884, 417)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(55, 23)
        Me.btnClose.TabIndex = 28
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(942, 452)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.c1fgSearchData)
        Me.Controls.Add(Me.lblTableName)
        Me.Controls.Add(Me.lblCodeName)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.cmbTableName)
        Me.Controls.Add(Me.xtbCodeName)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearch"
        Me.Text = "Search Data"
        CType(Me.c1fgSearchData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuClntDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents xtbCodeName As xtb.xtb
    Friend WithEvents cmbTableName As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblCodeName As System.Windows.Forms.Label
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents c1fgSearchData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmnuClntDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
