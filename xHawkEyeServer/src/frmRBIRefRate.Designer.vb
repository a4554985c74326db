<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRBIRefRate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRBIRefRate))
        Me.c1fgRBIRefRate = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnUpdate = New System.Windows.Forms.Button()
        CType(Me.c1fgRBIRefRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'c1fgRBIRefRate
        '
        Me.c1fgRBIRefRate.ColumnInfo = "2,0,0,0,0,90,Columns:"
        Me.c1fgRBIRefRate.Location = New System.Drawing.Point(12, 12)
        Me.c1fgRBIRefRate.Name = "c1fgRBIRefRate"
        Me.c1fgRBIRefRate.Rows.Count = 1
        Me.c1fgRBIRefRate.Rows.DefaultSize = 18
        Me.c1fgRBIRefRate.Size = New System.Drawing.Size(196, 131)
        Me.c1fgRBIRefRate.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgRBIRefRate.Styles"))
        Me.c1fgRBIRefRate.TabIndex = 5
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(71, 149)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 6
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'frmRBIRefRate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(228, 186)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.c1fgRBIRefRate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRBIRefRate"
        Me.Text = "RBI Ref Rate"
        CType(Me.c1fgRBIRefRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents c1fgRBIRefRate As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
End Class
