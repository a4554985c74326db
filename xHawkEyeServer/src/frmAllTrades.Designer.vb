Imports C1.Win.C1FlexGrid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAllTrades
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAllTrades))
        Me.cfgAllTrades = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.lblMsgs = New System.Windows.Forms.Label()
        Me.cfgMsgs = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmnuMsges = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuSaveToExcel = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.cfgAllTrades, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cfgMsgs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuMsges.SuspendLayout()
        Me.SuspendLayout()
        '
        'cfgAllTrades
        '
        Me.cfgAllTrades.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cfgAllTrades.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgAllTrades.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgAllTrades.Location = New System.Drawing.Point(1, 3)
        Me.cfgAllTrades.Name = "cfgAllTrades"
        Me.cfgAllTrades.Rows.DefaultSize = 18
        Me.cfgAllTrades.Rows.MinSize = 22
        Me.cfgAllTrades.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.cfgAllTrades.Size = New System.Drawing.Size(643, 177)
        Me.cfgAllTrades.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgAllTrades.Styles"))
        Me.cfgAllTrades.TabIndex = 8
        '
        'lblMsgs
        '
        Me.lblMsgs.AutoSize = True
        Me.lblMsgs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMsgs.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsgs.Location = New System.Drawing.Point(1, 198)
        Me.lblMsgs.Name = "lblMsgs"
        Me.lblMsgs.Size = New System.Drawing.Size(67, 16)
        Me.lblMsgs.TabIndex = 10
        Me.lblMsgs.Text = "Messages"
        '
        'cfgMsgs
        '
        Me.cfgMsgs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)), System.Windows.Forms.AnchorStyles)
        Me.cfgMsgs.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgMsgs.ColumnInfo = "10,0,0,0,0,90,Columns:"
        Me.cfgMsgs.Location = New System.Drawing.Point(1, 231)
        Me.cfgMsgs.Name = "cfgMsgs"
        Me.cfgMsgs.Rows.DefaultSize = 18
        Me.cfgMsgs.Size = New System.Drawing.Size(643, 148)
        Me.cfgMsgs.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgMsgs.Styles"))
        Me.cfgMsgs.TabIndex = 11
        '
        'cmnuMsges
        '
        Me.cmnuMsges.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuSaveToExcel})
        Me.cmnuMsges.Name = "cmnuMsges"
        Me.cmnuMsges.Size = New System.Drawing.Size(153, 48)
        '
        'cmnuSaveToExcel
        '
        Me.cmnuSaveToExcel.Name = "cmnuSaveToExcel"
        Me.cmnuSaveToExcel.Size = New System.Drawing.Size(152, 22)
        Me.cmnuSaveToExcel.Text = "Save To Excel"
        '
        'frmAllTrades
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(644, 382)
        Me.Controls.Add(Me.cfgMsgs)
        Me.Controls.Add(Me.lblMsgs)
        Me.Controls.Add(Me.cfgAllTrades)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "frmAllTrades"
        Me.Text = "All Trades Import"
        CType(Me.cfgAllTrades, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cfgMsgs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuMsges.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cfgAllTrades As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblMsgs As System.Windows.Forms.Label
    Friend WithEvents cfgMsgs As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmnuMsges As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuSaveToExcel As System.Windows.Forms.ToolStripMenuItem
End Class
