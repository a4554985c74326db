<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServerDetail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmServerDetail))
        Me.c1fgServerDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        CType(Me.c1fgServerDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'c1fgServerDetail
        '
        Me.c1fgServerDetail.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.c1fgServerDetail.ColumnInfo = "1,1,0,0,0,90,Columns:"
        Me.c1fgServerDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1fgServerDetail.ExtendLastCol = True
        Me.c1fgServerDetail.Location = New System.Drawing.Point(0, 0)
        Me.c1fgServerDetail.Name = "c1fgServerDetail"
        Me.c1fgServerDetail.Rows.Count = 1
        Me.c1fgServerDetail.Rows.DefaultSize = 18
        Me.c1fgServerDetail.Size = New System.Drawing.Size(226, 248)
        Me.c1fgServerDetail.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgServerDetail.Styles"))
        Me.c1fgServerDetail.TabIndex = 3
        '
        'frmServerDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(226, 248)
        Me.Controls.Add(Me.c1fgServerDetail)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmServerDetail"
        Me.Text = "Server Detail"
        CType(Me.c1fgServerDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents c1fgServerDetail As C1.Win.C1FlexGrid.C1FlexGrid
End Class
