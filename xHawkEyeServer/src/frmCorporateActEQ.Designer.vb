<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCorporateActEQ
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
        Me.lblNSESymbol = New System.Windows.Forms.Label()
        Me.txtNSESymbol = New System.Windows.Forms.TextBox()
        Me.lblSeries = New System.Windows.Forms.Label()
        Me.lblBSEScripcode = New System.Windows.Forms.Label()
        Me.lblCorpoActnType = New System.Windows.Forms.Label()
        Me.lblAdjstFact = New System.Windows.Forms.Label()
        Me.txtSeries = New System.Windows.Forms.TextBox()
        Me.txtBSEScripcode = New System.Windows.Forms.TextBox()
        Me.txtAdjstmentFactor = New System.Windows.Forms.TextBox()
        Me.CmbCorpActnType = New System.Windows.Forms.ComboBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnProcess = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblNSESymbol
        '
        Me.lblNSESymbol.AutoSize = True
        Me.lblNSESymbol.Location = New System.Drawing.Point(24, 24)
        Me.lblNSESymbol.Name = "lblNSESymbol"
        Me.lblNSESymbol.Size = New System.Drawing.Size(66, 13)
        Me.lblNSESymbol.TabIndex = 0
        Me.lblNSESymbol.Text = "NSE Symbol"
        '
        'txtNSESymbol
        '
        Me.txtNSESymbol.Location = New System.Drawing.Point(143, 17)
        Me.txtNSESymbol.Name = "txtNSESymbol"
        Me.txtNSESymbol.Size = New System.Drawing.Size(100, 20)
        Me.txtNSESymbol.TabIndex = 1
        '
        'lblSeries
        '
        Me.lblSeries.AutoSize = True
        Me.lblSeries.Location = New System.Drawing.Point(24, 56)
        Me.lblSeries.Name = "lblSeries"
        Me.lblSeries.Size = New System.Drawing.Size(36, 13)
        Me.lblSeries.TabIndex = 2
        Me.lblSeries.Text = "Series"
        '
        'lblBSEScripcode
        '
        Me.lblBSEScripcode.AutoSize = True
        Me.lblBSEScripcode.Location = New System.Drawing.Point(24, 90)
        Me.lblBSEScripcode.Name = "lblBSEScripcode"
        Me.lblBSEScripcode.Size = New System.Drawing.Size(80, 13)
        Me.lblBSEScripcode.TabIndex = 3
        Me.lblBSEScripcode.Text = "BSE ScripCode"
        '
        'lblCorpoActnType
        '
        Me.lblCorpoActnType.AutoSize = True
        Me.lblCorpoActnType.Location = New System.Drawing.Point(24, 120)
        Me.lblCorpoActnType.Name = "lblCorpoActnType"
        Me.lblCorpoActnType.Size = New System.Drawing.Size(107, 13)
        Me.lblCorpoActnType.TabIndex = 4
        Me.lblCorpoActnType.Text = "Crporate Action Type"
        '
        'lblAdjstFact
        '
        Me.lblAdjstFact.AutoSize = True
        Me.lblAdjstFact.Location = New System.Drawing.Point(24, 154)
        Me.lblAdjstFact.Name = "lblAdjstFact"
        Me.lblAdjstFact.Size = New System.Drawing.Size(92, 13)
        Me.lblAdjstFact.TabIndex = 5
        Me.lblAdjstFact.Text = "Adjustment Factor"
        '
        'txtSeries
        '
        Me.txtSeries.Location = New System.Drawing.Point(143, 49)
        Me.txtSeries.Name = "txtSeries"
        Me.txtSeries.Size = New System.Drawing.Size(100, 20)
        Me.txtSeries.TabIndex = 6
        '
        'txtBSEScripcode
        '
        Me.txtBSEScripcode.Location = New System.Drawing.Point(143, 83)
        Me.txtBSEScripcode.Name = "txtBSEScripcode"
        Me.txtBSEScripcode.Size = New System.Drawing.Size(100, 20)
        Me.txtBSEScripcode.TabIndex = 7
        '
        'txtAdjstmentFactor
        '
        Me.txtAdjstmentFactor.Location = New System.Drawing.Point(143, 147)
        Me.txtAdjstmentFactor.Name = "txtAdjstmentFactor"
        Me.txtAdjstmentFactor.Size = New System.Drawing.Size(100, 20)
        Me.txtAdjstmentFactor.TabIndex = 8
        '
        'CmbCorpActnType
        '
        Me.CmbCorpActnType.FormattingEnabled = True
        Me.CmbCorpActnType.Items.AddRange(New Object() {"Split", "Bonus", "RightIssue", "Cosollidate"})
        Me.CmbCorpActnType.Location = New System.Drawing.Point(143, 112)
        Me.CmbCorpActnType.Name = "CmbCorpActnType"
        Me.CmbCorpActnType.Size = New System.Drawing.Size(121, 21)
        Me.CmbCorpActnType.TabIndex = 27
        '
        'btnUpdate
        '
        Me.btnUpdate.Enabled = False
        Me.btnUpdate.Location = New System.Drawing.Point(27, 195)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(56, 23)
        Me.btnUpdate.TabIndex = 28
        Me.btnUpdate.Text = "Add"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(208, 195)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(56, 23)
        Me.btnClose.TabIndex = 29
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnProcess
        '
        Me.btnProcess.Enabled = False
        Me.btnProcess.Location = New System.Drawing.Point(118, 195)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(56, 23)
        Me.btnProcess.TabIndex = 30
        Me.btnProcess.Text = "Process"
        Me.btnProcess.UseVisualStyleBackColor = True
        '
        'frmCorporateActEQ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(292, 231)
        Me.Controls.Add(Me.btnProcess)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.CmbCorpActnType)
        Me.Controls.Add(Me.txtAdjstmentFactor)
        Me.Controls.Add(Me.txtBSEScripcode)
        Me.Controls.Add(Me.txtSeries)
        Me.Controls.Add(Me.lblAdjstFact)
        Me.Controls.Add(Me.lblCorpoActnType)
        Me.Controls.Add(Me.lblBSEScripcode)
        Me.Controls.Add(Me.lblSeries)
        Me.Controls.Add(Me.txtNSESymbol)
        Me.Controls.Add(Me.lblNSESymbol)
        Me.Name = "frmCorporateActEQ"
        Me.Text = "Corporate Action EQ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNSESymbol As System.Windows.Forms.Label
    Friend WithEvents txtNSESymbol As System.Windows.Forms.TextBox
    Friend WithEvents lblSeries As System.Windows.Forms.Label
    Friend WithEvents lblBSEScripcode As System.Windows.Forms.Label
    Friend WithEvents lblCorpoActnType As System.Windows.Forms.Label
    Friend WithEvents lblAdjstFact As System.Windows.Forms.Label
    Friend WithEvents txtSeries As System.Windows.Forms.TextBox
    Friend WithEvents txtBSEScripcode As System.Windows.Forms.TextBox
    Friend WithEvents txtAdjstmentFactor As System.Windows.Forms.TextBox
    Friend WithEvents CmbCorpActnType As System.Windows.Forms.ComboBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnProcess As System.Windows.Forms.Button
End Class
