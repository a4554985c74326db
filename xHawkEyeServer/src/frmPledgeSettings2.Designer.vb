<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPledgeSettings2
    Inherits DevExpress.XtraEditors.XtraForm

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
        Me.lblClientDebitAbove = New DevExpress.XtraEditors.LabelControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkDPStock = New DevExpress.XtraEditors.CheckEdit()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.xtbMinStock = New DevExpress.XtraEditors.TextEdit()
        Me.lblMinStockVal = New DevExpress.XtraEditors.LabelControl()
        Me.xtbClientDebit = New DevExpress.XtraEditors.TextEdit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.chkDPStock.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xtbMinStock.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xtbClientDebit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblClientDebitAbove
        '
        Me.lblClientDebitAbove.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblClientDebitAbove.Location = New System.Drawing.Point(12, 20)
        Me.lblClientDebitAbove.Name = "lblClientDebitAbove"
        Me.lblClientDebitAbove.Size = New System.Drawing.Size(104, 13)
        Me.lblClientDebitAbove.TabIndex = 0
        Me.lblClientDebitAbove.Text = "Client Debit Above"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkDPStock)
        Me.GroupBox1.Controls.Add(Me.btnClose)
        Me.GroupBox1.Controls.Add(Me.btnSave)
        Me.GroupBox1.Controls.Add(Me.xtbMinStock)
        Me.GroupBox1.Controls.Add(Me.lblMinStockVal)
        Me.GroupBox1.Controls.Add(Me.xtbClientDebit)
        Me.GroupBox1.Controls.Add(Me.lblClientDebitAbove)
        Me.GroupBox1.Location = New System.Drawing.Point(3, -4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(233, 138)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'chkDPStock
        '
        Me.chkDPStock.Location = New System.Drawing.Point(10, 111)
        Me.chkDPStock.Name = "chkDPStock"
        Me.chkDPStock.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkDPStock.Properties.Appearance.Options.UseFont = True
        Me.chkDPStock.Properties.Caption = " DP Stock"
        Me.chkDPStock.Size = New System.Drawing.Size(91, 19)
        Me.chkDPStock.TabIndex = 5
        '
        'btnClose
        '
        Me.btnClose.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Appearance.Options.UseFont = True
        Me.btnClose.Location = New System.Drawing.Point(170, 109)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'btnSave
        '
        Me.btnSave.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSave.Appearance.Options.UseFont = True
        Me.btnSave.Location = New System.Drawing.Point(108, 109)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(56, 23)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save"
        '
        'xtbMinStock
        '
        Me.xtbMinStock.Location = New System.Drawing.Point(137, 65)
        Me.xtbMinStock.Name = "xtbMinStock"
        Me.xtbMinStock.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.xtbMinStock.Properties.Mask.PlaceHolder = Global.Microsoft.VisualBasic.ChrW(100)
        Me.xtbMinStock.Properties.MaxLength = 10
        Me.xtbMinStock.Size = New System.Drawing.Size(89, 20)
        Me.xtbMinStock.TabIndex = 2
        '
        'lblMinStockVal
        '
        Me.lblMinStockVal.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMinStockVal.Location = New System.Drawing.Point(12, 68)
        Me.lblMinStockVal.Name = "lblMinStockVal"
        Me.lblMinStockVal.Size = New System.Drawing.Size(89, 13)
        Me.lblMinStockVal.TabIndex = 0
        Me.lblMinStockVal.Text = "Min Stock Value"
        '
        'xtbClientDebit
        '
        Me.xtbClientDebit.EditValue = ""
        Me.xtbClientDebit.Location = New System.Drawing.Point(137, 17)
        Me.xtbClientDebit.Name = "xtbClientDebit"
        Me.xtbClientDebit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.xtbClientDebit.Properties.Mask.PlaceHolder = Global.Microsoft.VisualBasic.ChrW(100)
        Me.xtbClientDebit.Properties.MaxLength = 10
        Me.xtbClientDebit.Size = New System.Drawing.Size(89, 20)
        Me.xtbClientDebit.TabIndex = 1
        '
        'frmPledgeSettings2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(240, 136)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmPledgeSettings2"
        Me.Text = "frmPledgeSettings2"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.chkDPStock.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xtbMinStock.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xtbClientDebit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblClientDebitAbove As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents xtbClientDebit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblMinStockVal As DevExpress.XtraEditors.LabelControl
    Friend WithEvents xtbMinStock As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkDPStock As DevExpress.XtraEditors.CheckEdit
End Class
