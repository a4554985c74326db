<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseCapitalUpdate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaseCapitalUpdate))
        Me.c1fgBaseCapitalUpdate = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.cmb_ValuesIn = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.c1fgBaseCapitalUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'c1fgBaseCapitalUpdate
        '
        Me.c1fgBaseCapitalUpdate.BackColor = System.Drawing.Color.White
        Me.c1fgBaseCapitalUpdate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.c1fgBaseCapitalUpdate.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.XpThemes
        Me.c1fgBaseCapitalUpdate.ColumnInfo = "2,0,0,0,0,90,Columns:0{ImageAlign:Stretch;ImageAlignFixed:Stretch;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{ImageAlign:Stretch;ImageAlignFixed:Stretch;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.c1fgBaseCapitalUpdate.Location = New System.Drawing.Point(2, 0)
        Me.c1fgBaseCapitalUpdate.Name = "c1fgBaseCapitalUpdate"
        Me.c1fgBaseCapitalUpdate.Rows.Count = 1
        Me.c1fgBaseCapitalUpdate.Rows.DefaultSize = 18
        Me.c1fgBaseCapitalUpdate.Size = New System.Drawing.Size(223, 143)
        Me.c1fgBaseCapitalUpdate.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgBaseCapitalUpdate.Styles"))
        Me.c1fgBaseCapitalUpdate.TabIndex = 6
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.Color.Black
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnUpdate.Location = New System.Drawing.Point(9, 176)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 7
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'cmb_ValuesIn
        '
        Me.cmb_ValuesIn.FormattingEnabled = True
        Me.cmb_ValuesIn.Location = New System.Drawing.Point(102, 149)
        Me.cmb_ValuesIn.Name = "cmb_ValuesIn"
        Me.cmb_ValuesIn.Size = New System.Drawing.Size(85, 21)
        Me.cmb_ValuesIn.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(19, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Values In"
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Black
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(107, 176)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'frmBaseCapitalUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(228, 204)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmb_ValuesIn)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.c1fgBaseCapitalUpdate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBaseCapitalUpdate"
        Me.Text = "Base Capital Update"
        CType(Me.c1fgBaseCapitalUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents c1fgBaseCapitalUpdate As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents cmb_ValuesIn As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
