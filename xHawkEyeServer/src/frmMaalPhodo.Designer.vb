<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaalPhodo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMaalPhodo))
        Me.btnMaalPhodo = New System.Windows.Forms.Button()
        Me.xtbClientCode = New xtb.xtb(Me.components)
        Me.xtbMessages = New xtb.xtb(Me.components)
        Me.c1fgDisplayData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.xtbReqAmt = New xtb.xtb(Me.components)
        Me.c1ActualData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblClientcode = New System.Windows.Forms.Label()
        Me.lblReqAmt = New System.Windows.Forms.Label()
        Me.xtbOrderPlacedBy = New xtb.xtb(Me.components)
        Me.cmbTradeTime = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmnuClntDisplay = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveExcel = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.c1fgDisplayData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.c1ActualData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuClntDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnMaalPhodo
        '
        Me.btnMaalPhodo.Location = New System.Drawing.Point(505, 9)
        Me.btnMaalPhodo.Name = "btnMaalPhodo"
        Me.btnMaalPhodo.Size = New System.Drawing.Size(116, 23)
        Me.btnMaalPhodo.TabIndex = 4
        Me.btnMaalPhodo.Text = "Show MaalFodo"
        Me.btnMaalPhodo.UseVisualStyleBackColor = True
        '
        'xtbClientCode
        '
        Me.xtbClientCode.Alignment = 0
        Me.xtbClientCode.AllowNegative = False
        Me.xtbClientCode.AllowSpaces = True
        Me.xtbClientCode.AllowSplChars = False
        Me.xtbClientCode.Appearance = 0
        Me.xtbClientCode.AssocCtl = ""
        Me.xtbClientCode.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbClientCode.BorderStyle1 = 1
        Me.xtbClientCode.CaseType = xtb.xtb.eCaseType.NoCaseCheck
        Me.xtbClientCode.DataType = xtb.xtb.eDataType.Nos_Only
        Me.xtbClientCode.DateMask = "dd/mm/yyyy"
        Me.xtbClientCode.DecimalPlaces = CType(0, Short)
        Me.xtbClientCode.DefaultText = ""
        Me.xtbClientCode.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbClientCode.Editable = True
        Me.xtbClientCode.FieldName = ""
        Me.xtbClientCode.ForeColor = System.Drawing.Color.Gray
        Me.xtbClientCode.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbClientCode.Location = New System.Drawing.Point(75, 10)
        Me.xtbClientCode.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbClientCode.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbClientCode.MaintainState = True
        Me.xtbClientCode.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbClientCode.Name = "xtbClientCode"
        Me.xtbClientCode.Persist = False
        Me.xtbClientCode.RangeMax = 0.0R
        Me.xtbClientCode.RangeMin = 0.0R
        Me.xtbClientCode.Required = False
        Me.xtbClientCode.SaveData = True
        Me.xtbClientCode.Size = New System.Drawing.Size(105, 21)
        Me.xtbClientCode.TabIndex = 1
        Me.xtbClientCode.TabOnReturnKey = True
        Me.xtbClientCode.ValidData = False
        Me.xtbClientCode.ValidKeys = ""
        Me.xtbClientCode.ValidKeysData = Nothing
        '
        'xtbMessages
        '
        Me.xtbMessages.Alignment = 0
        Me.xtbMessages.AllowNegative = False
        Me.xtbMessages.AllowSpaces = True
        Me.xtbMessages.AllowSplChars = False
        Me.xtbMessages.Appearance = 0
        Me.xtbMessages.AssocCtl = ""
        Me.xtbMessages.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMessages.BorderStyle1 = 1
        Me.xtbMessages.CaseType = xtb.xtb.eCaseType.NoCaseCheck
        Me.xtbMessages.DataType = xtb.xtb.eDataType.All_Chars
        Me.xtbMessages.DateMask = "dd/mm/yyyy"
        Me.xtbMessages.DecimalPlaces = CType(2, Short)
        Me.xtbMessages.DefaultText = ""
        Me.xtbMessages.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbMessages.Editable = True
        Me.xtbMessages.FieldName = ""
        Me.xtbMessages.ForeColor = System.Drawing.Color.Gray
        Me.xtbMessages.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMessages.Location = New System.Drawing.Point(12, 42)
        Me.xtbMessages.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbMessages.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbMessages.MaintainState = True
        Me.xtbMessages.Margin = New System.Windows.Forms.Padding(4)
        Me.xtbMessages.Multiline = True
        Me.xtbMessages.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbMessages.Name = "xtbMessages"
        Me.xtbMessages.Persist = False
        Me.xtbMessages.RangeMax = 0.0R
        Me.xtbMessages.RangeMin = 0.0R
        Me.xtbMessages.Required = False
        Me.xtbMessages.SaveData = True
        Me.xtbMessages.Size = New System.Drawing.Size(955, 74)
        Me.xtbMessages.TabIndex = 6
        Me.xtbMessages.TabOnReturnKey = True
        Me.xtbMessages.ValidData = False
        Me.xtbMessages.ValidKeys = ""
        Me.xtbMessages.ValidKeysData = Nothing
        '
        'c1fgDisplayData
        '
        Me.c1fgDisplayData.AutoClipboard = True
        Me.c1fgDisplayData.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.c1fgDisplayData.Location = New System.Drawing.Point(12, 372)
        Me.c1fgDisplayData.Name = "c1fgDisplayData"
        Me.c1fgDisplayData.Rows.Count = 1
        Me.c1fgDisplayData.Rows.DefaultSize = 18
        Me.c1fgDisplayData.Size = New System.Drawing.Size(955, 269)
        Me.c1fgDisplayData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgDisplayData.Styles"))
        Me.c1fgDisplayData.TabIndex = 8
        '
        'xtbReqAmt
        '
        Me.xtbReqAmt.Alignment = 0
        Me.xtbReqAmt.AllowNegative = False
        Me.xtbReqAmt.AllowSpaces = True
        Me.xtbReqAmt.AllowSplChars = False
        Me.xtbReqAmt.Appearance = 0
        Me.xtbReqAmt.AssocCtl = ""
        Me.xtbReqAmt.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbReqAmt.BorderStyle1 = 1
        Me.xtbReqAmt.CaseType = xtb.xtb.eCaseType.NoCaseCheck
        Me.xtbReqAmt.DataType = xtb.xtb.eDataType.Nos_Only
        Me.xtbReqAmt.DateMask = "dd/mm/yyyy"
        Me.xtbReqAmt.DecimalPlaces = CType(0, Short)
        Me.xtbReqAmt.DefaultText = ""
        Me.xtbReqAmt.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbReqAmt.Editable = True
        Me.xtbReqAmt.FieldName = ""
        Me.xtbReqAmt.ForeColor = System.Drawing.Color.Gray
        Me.xtbReqAmt.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbReqAmt.Location = New System.Drawing.Point(277, 10)
        Me.xtbReqAmt.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbReqAmt.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbReqAmt.MaintainState = True
        Me.xtbReqAmt.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbReqAmt.Name = "xtbReqAmt"
        Me.xtbReqAmt.Persist = False
        Me.xtbReqAmt.RangeMax = 0.0R
        Me.xtbReqAmt.RangeMin = 0.0R
        Me.xtbReqAmt.Required = False
        Me.xtbReqAmt.SaveData = True
        Me.xtbReqAmt.Size = New System.Drawing.Size(98, 21)
        Me.xtbReqAmt.TabIndex = 3
        Me.xtbReqAmt.TabOnReturnKey = True
        Me.xtbReqAmt.Text = "0"
        Me.xtbReqAmt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.xtbReqAmt.ValidData = False
        Me.xtbReqAmt.ValidKeys = ""
        Me.xtbReqAmt.ValidKeysData = Nothing
        '
        'c1ActualData
        '
        Me.c1ActualData.AutoClipboard = True
        Me.c1ActualData.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.c1ActualData.Location = New System.Drawing.Point(13, 123)
        Me.c1ActualData.Name = "c1ActualData"
        Me.c1ActualData.Rows.Count = 1
        Me.c1ActualData.Rows.DefaultSize = 18
        Me.c1ActualData.Size = New System.Drawing.Size(955, 247)
        Me.c1ActualData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1ActualData.Styles"))
        Me.c1ActualData.TabIndex = 7
        '
        'lblClientcode
        '
        Me.lblClientcode.AutoSize = True
        Me.lblClientcode.Location = New System.Drawing.Point(12, 14)
        Me.lblClientcode.Name = "lblClientcode"
        Me.lblClientcode.Size = New System.Drawing.Size(62, 13)
        Me.lblClientcode.TabIndex = 0
        Me.lblClientcode.Text = "Client Code"
        '
        'lblReqAmt
        '
        Me.lblReqAmt.AutoSize = True
        Me.lblReqAmt.Location = New System.Drawing.Point(187, 14)
        Me.lblReqAmt.Name = "lblReqAmt"
        Me.lblReqAmt.Size = New System.Drawing.Size(90, 13)
        Me.lblReqAmt.TabIndex = 2
        Me.lblReqAmt.Text = "Required Amount"
        '
        'xtbOrderPlacedBy
        '
        Me.xtbOrderPlacedBy.Alignment = 0
        Me.xtbOrderPlacedBy.AllowNegative = False
        Me.xtbOrderPlacedBy.AllowSpaces = True
        Me.xtbOrderPlacedBy.AllowSplChars = False
        Me.xtbOrderPlacedBy.Appearance = 0
        Me.xtbOrderPlacedBy.AssocCtl = ""
        Me.xtbOrderPlacedBy.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbOrderPlacedBy.BorderStyle1 = 1
        Me.xtbOrderPlacedBy.CaseType = xtb.xtb.eCaseType.NoCaseCheck
        Me.xtbOrderPlacedBy.DataType = xtb.xtb.eDataType.Nos_Only
        Me.xtbOrderPlacedBy.DateMask = "dd/mm/yyyy"
        Me.xtbOrderPlacedBy.DecimalPlaces = CType(0, Short)
        Me.xtbOrderPlacedBy.DefaultText = ""
        Me.xtbOrderPlacedBy.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbOrderPlacedBy.Editable = True
        Me.xtbOrderPlacedBy.FieldName = ""
        Me.xtbOrderPlacedBy.ForeColor = System.Drawing.Color.Gray
        Me.xtbOrderPlacedBy.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbOrderPlacedBy.Location = New System.Drawing.Point(729, 10)
        Me.xtbOrderPlacedBy.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbOrderPlacedBy.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbOrderPlacedBy.MaintainState = True
        Me.xtbOrderPlacedBy.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbOrderPlacedBy.Name = "xtbOrderPlacedBy"
        Me.xtbOrderPlacedBy.Persist = False
        Me.xtbOrderPlacedBy.RangeMax = 0.0R
        Me.xtbOrderPlacedBy.RangeMin = 0.0R
        Me.xtbOrderPlacedBy.Required = False
        Me.xtbOrderPlacedBy.SaveData = True
        Me.xtbOrderPlacedBy.Size = New System.Drawing.Size(105, 21)
        Me.xtbOrderPlacedBy.TabIndex = 5
        Me.xtbOrderPlacedBy.TabOnReturnKey = True
        Me.xtbOrderPlacedBy.ValidData = False
        Me.xtbOrderPlacedBy.ValidKeys = ""
        Me.xtbOrderPlacedBy.ValidKeysData = Nothing
        Me.xtbOrderPlacedBy.Visible = False
        '
        'cmbTradeTime
        '
        Me.cmbTradeTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbTradeTime.FormattingEnabled = True
        Me.cmbTradeTime.Location = New System.Drawing.Point(418, 10)
        Me.cmbTradeTime.Name = "cmbTradeTime"
        Me.cmbTradeTime.Size = New System.Drawing.Size(81, 21)
        Me.cmbTradeTime.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(389, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Type"
        '
        'cmnuClntDisplay
        '
        Me.cmnuClntDisplay.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem})
        Me.cmnuClntDisplay.Name = "cmnuClntRealTime"
        Me.cmnuClntDisplay.Size = New System.Drawing.Size(153, 48)
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaveExcel})
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save  As"
        '
        'mnuSaveExcel
        '
        Me.mnuSaveExcel.Name = "mnuSaveExcel"
        Me.mnuSaveExcel.Size = New System.Drawing.Size(152, 22)
        Me.mnuSaveExcel.Text = "Excel"
        '
        'frmMaalPhodo
        '
        Me.AcceptButton = Me.btnMaalPhodo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(980, 646)
        Me.Controls.Add(Me.cmbTradeTime)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblReqAmt)
        Me.Controls.Add(Me.lblClientcode)
        Me.Controls.Add(Me.c1ActualData)
        Me.Controls.Add(Me.c1fgDisplayData)
        Me.Controls.Add(Me.xtbMessages)
        Me.Controls.Add(Me.xtbReqAmt)
        Me.Controls.Add(Me.xtbOrderPlacedBy)
        Me.Controls.Add(Me.xtbClientCode)
        Me.Controls.Add(Me.btnMaalPhodo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmMaalPhodo"
        Me.Text = "Maal Phodo Calculations"
        CType(Me.c1fgDisplayData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.c1ActualData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuClntDisplay.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnMaalPhodo As System.Windows.Forms.Button
    Friend WithEvents xtbClientCode As xtb.xtb
    Friend WithEvents xtbMessages As xtb.xtb
    Friend WithEvents c1fgDisplayData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents xtbReqAmt As xtb.xtb
    Friend WithEvents c1ActualData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblClientcode As System.Windows.Forms.Label
    Friend WithEvents lblReqAmt As System.Windows.Forms.Label
    Friend WithEvents xtbOrderPlacedBy As xtb.xtb
    Friend WithEvents cmbTradeTime As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmnuClntDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveExcel As System.Windows.Forms.ToolStripMenuItem
End Class
