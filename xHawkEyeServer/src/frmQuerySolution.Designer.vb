<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQuerySolution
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQuerySolution))
        Me.xtbMessages = New xtb.xtb(Me.components)
        Me.c1fgQueryDetails = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmnuCRISP = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnu_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnu_SaveAs_Excel = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnu_SaveAs_CSV = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.c1fgQueryDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuCRISP.SuspendLayout()
        Me.SuspendLayout()
        '
        'xtbMessages
        '
        Me.xtbMessages.AcceptsReturn = True
        Me.xtbMessages.AcceptsTab = True
        Me.xtbMessages.Alignment = 0
        Me.xtbMessages.AllowNegative = True
        Me.xtbMessages.AllowSpaces = True
        Me.xtbMessages.AllowSplChars = True
        Me.xtbMessages.Appearance = 0
        Me.xtbMessages.AssocCtl = ""
        Me.xtbMessages.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMessages.BorderStyle1 = 1
        Me.xtbMessages.CaseType = xtb.xtb.eCaseType.AsIs
        Me.xtbMessages.DataType = xtb.xtb.eDataType.CharString
        Me.xtbMessages.DateMask = "dd/mm/yyyy"
        Me.xtbMessages.DecimalPlaces = CType(2, Short)
        Me.xtbMessages.DefaultText = ""
        Me.xtbMessages.DisabledColor = System.Drawing.Color.White
        Me.xtbMessages.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.xtbMessages.Editable = True
        Me.xtbMessages.FieldName = ""
        Me.xtbMessages.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xtbMessages.ForeColor = System.Drawing.Color.Black
        Me.xtbMessages.GotFocusColor = System.Drawing.Color.White
        Me.xtbMessages.Location = New System.Drawing.Point(0, 0)
        Me.xtbMessages.LockedColor = System.Drawing.Color.Empty
        Me.xtbMessages.LockedForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMessages.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMessages.MaintainState = True
        Me.xtbMessages.Multiline = True
        Me.xtbMessages.MustFillColor = System.Drawing.Color.Black
        Me.xtbMessages.Name = "xtbMessages"
        Me.xtbMessages.Persist = False
        Me.xtbMessages.RangeMax = 0.0R
        Me.xtbMessages.RangeMin = 0.0R
        Me.xtbMessages.Required = False
        Me.xtbMessages.SaveData = True
        Me.xtbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.xtbMessages.Size = New System.Drawing.Size(590, 220)
        Me.xtbMessages.TabIndex = 2
        Me.xtbMessages.TabOnReturnKey = True
        Me.xtbMessages.ValidData = True
        Me.xtbMessages.ValidKeys = ""
        Me.xtbMessages.ValidKeysData = Nothing
        '
        'c1fgQueryDetails
        '
        Me.c1fgQueryDetails.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.ColumnsUniform
        Me.c1fgQueryDetails.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.c1fgQueryDetails.ColumnInfo = "5,0,0,0,0,90,Columns:"
        Me.c1fgQueryDetails.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.c1fgQueryDetails.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.c1fgQueryDetails.ForeColor = System.Drawing.SystemColors.Window
        Me.c1fgQueryDetails.Location = New System.Drawing.Point(0, 220)
        Me.c1fgQueryDetails.Name = "c1fgQueryDetails"
        Me.c1fgQueryDetails.Rows.Count = 2
        Me.c1fgQueryDetails.Rows.DefaultSize = 18
        Me.c1fgQueryDetails.Size = New System.Drawing.Size(590, 328)
        Me.c1fgQueryDetails.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgQueryDetails.Styles"))
        Me.c1fgQueryDetails.TabIndex = 1
        '
        'cmnuCRISP
        '
        Me.cmnuCRISP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnu_SaveAs})
        Me.cmnuCRISP.Name = "cmnu"
        Me.cmnuCRISP.Size = New System.Drawing.Size(125, 26)
        '
        'cmnu_SaveAs
        '
        Me.cmnu_SaveAs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnu_SaveAs_Excel, Me.cmnu_SaveAs_CSV})
        Me.cmnu_SaveAs.Name = "cmnu_SaveAs"
        Me.cmnu_SaveAs.Size = New System.Drawing.Size(124, 22)
        Me.cmnu_SaveAs.Text = "Save As"
        '
        'cmnu_SaveAs_Excel
        '
        Me.cmnu_SaveAs_Excel.Name = "cmnu_SaveAs_Excel"
        Me.cmnu_SaveAs_Excel.Size = New System.Drawing.Size(110, 22)
        Me.cmnu_SaveAs_Excel.Text = "Excel"
        '
        'cmnu_SaveAs_CSV
        '
        Me.cmnu_SaveAs_CSV.Name = "cmnu_SaveAs_CSV"
        Me.cmnu_SaveAs_CSV.Size = New System.Drawing.Size(110, 22)
        Me.cmnu_SaveAs_CSV.Text = "CSV"
        '
        'frmQuerySolution
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(590, 548)
        Me.Controls.Add(Me.xtbMessages)
        Me.Controls.Add(Me.c1fgQueryDetails)
        Me.MaximizeBox = False
        Me.Name = "frmQuerySolution"
        Me.Text = "Query Solution"
        CType(Me.c1fgQueryDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuCRISP.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents xtbMessages As xtb.xtb
    Friend WithEvents c1fgQueryDetails As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmnuCRISP As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnu_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnu_SaveAs_Excel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnu_SaveAs_CSV As System.Windows.Forms.ToolStripMenuItem
End Class
