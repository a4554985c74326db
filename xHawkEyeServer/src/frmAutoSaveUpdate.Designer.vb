<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoSaveUpdate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutoSaveUpdate))
        Me.grpNotifierPref = New System.Windows.Forms.GroupBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.cfgAutoSaveUpdate = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.grpNotifierPref.SuspendLayout()
        CType(Me.cfgAutoSaveUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpNotifierPref
        '
        Me.grpNotifierPref.Controls.Add(Me.btnSave)
        Me.grpNotifierPref.Controls.Add(Me.cfgAutoSaveUpdate)
        Me.grpNotifierPref.Location = New System.Drawing.Point(12, 12)
        Me.grpNotifierPref.Name = "grpNotifierPref"
        Me.grpNotifierPref.Size = New System.Drawing.Size(609, 179)
        Me.grpNotifierPref.TabIndex = 16
        Me.grpNotifierPref.TabStop = False
        Me.grpNotifierPref.Text = "Auto Save Update"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(518, 150)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 12
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cfgAutoSaveUpdate
        '
        Me.cfgAutoSaveUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.cfgAutoSaveUpdate.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromTop
        Me.cfgAutoSaveUpdate.AutoSearchDelay = 2.0R
        Me.cfgAutoSaveUpdate.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.cfgAutoSaveUpdate.ColumnInfo = "7,0,0,0,0,90,Columns:0{DataType:System.String;TextAlign:LeftCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.cfgAutoSaveUpdate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cfgAutoSaveUpdate.ForeColor = System.Drawing.Color.Black
        Me.cfgAutoSaveUpdate.Location = New System.Drawing.Point(6, 20)
        Me.cfgAutoSaveUpdate.Name = "cfgAutoSaveUpdate"
        Me.cfgAutoSaveUpdate.Rows.Count = 2
        Me.cfgAutoSaveUpdate.Rows.DefaultSize = 18
        Me.cfgAutoSaveUpdate.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.CellRange
        Me.cfgAutoSaveUpdate.ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.WhenEditing
        Me.cfgAutoSaveUpdate.Size = New System.Drawing.Size(597, 124)
        Me.cfgAutoSaveUpdate.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("cfgAutoSaveUpdate.Styles"))
        Me.cfgAutoSaveUpdate.TabIndex = 11
        Me.cfgAutoSaveUpdate.TabStop = False
        '
        'frmAutoSaveUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(638, 202)
        Me.Controls.Add(Me.grpNotifierPref)
        Me.Name = "frmAutoSaveUpdate"
        Me.Text = "Auto Save Update"
        Me.grpNotifierPref.ResumeLayout(False)
        CType(Me.cfgAutoSaveUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpNotifierPref As System.Windows.Forms.GroupBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cfgAutoSaveUpdate As C1.Win.C1FlexGrid.C1FlexGrid
End Class
