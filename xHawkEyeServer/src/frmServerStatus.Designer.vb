<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServerStatus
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
        Me.lblBackupStatus = New System.Windows.Forms.Label
        Me.lblDetailstatus = New System.Windows.Forms.Label
        Me.lblScripmasterstatus = New System.Windows.Forms.Label
        Me.lblClientVersion = New System.Windows.Forms.Label
        Me.gpbVersonReleased = New System.Windows.Forms.GroupBox
        Me.gpbScripmaster = New System.Windows.Forms.GroupBox
        Me.gplDetails = New System.Windows.Forms.GroupBox
        Me.gpbLastDBBackup = New System.Windows.Forms.GroupBox
        Me.grpMorningProcess = New System.Windows.Forms.GroupBox
        Me.lblMornProcStatus = New System.Windows.Forms.Label
        Me.gpbLastSpan = New System.Windows.Forms.GroupBox
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.grbFOSettlement = New System.Windows.Forms.GroupBox
        Me.lblFOSettlementStatus = New System.Windows.Forms.Label
        Me.gpbVersonReleased.SuspendLayout()
        Me.gpbScripmaster.SuspendLayout()
        Me.gplDetails.SuspendLayout()
        Me.gpbLastDBBackup.SuspendLayout()
        Me.grpMorningProcess.SuspendLayout()
        Me.gpbLastSpan.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbFOSettlement.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblBackupStatus
        '
        Me.lblBackupStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblBackupStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBackupStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBackupStatus.ForeColor = System.Drawing.Color.Black
        Me.lblBackupStatus.Location = New System.Drawing.Point(3, 17)
        Me.lblBackupStatus.Name = "lblBackupStatus"
        Me.lblBackupStatus.Size = New System.Drawing.Size(234, 20)
        Me.lblBackupStatus.TabIndex = 25
        '
        'lblDetailstatus
        '
        Me.lblDetailstatus.BackColor = System.Drawing.Color.Transparent
        Me.lblDetailstatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDetailstatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetailstatus.ForeColor = System.Drawing.Color.Black
        Me.lblDetailstatus.Location = New System.Drawing.Point(3, 17)
        Me.lblDetailstatus.Name = "lblDetailstatus"
        Me.lblDetailstatus.Size = New System.Drawing.Size(234, 21)
        Me.lblDetailstatus.TabIndex = 24
        '
        'lblScripmasterstatus
        '
        Me.lblScripmasterstatus.BackColor = System.Drawing.Color.Transparent
        Me.lblScripmasterstatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblScripmasterstatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScripmasterstatus.ForeColor = System.Drawing.Color.Black
        Me.lblScripmasterstatus.Location = New System.Drawing.Point(3, 17)
        Me.lblScripmasterstatus.Name = "lblScripmasterstatus"
        Me.lblScripmasterstatus.Size = New System.Drawing.Size(234, 117)
        Me.lblScripmasterstatus.TabIndex = 22
        '
        'lblClientVersion
        '
        Me.lblClientVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblClientVersion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblClientVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientVersion.ForeColor = System.Drawing.Color.Black
        Me.lblClientVersion.Location = New System.Drawing.Point(3, 17)
        Me.lblClientVersion.Name = "lblClientVersion"
        Me.lblClientVersion.Size = New System.Drawing.Size(234, 26)
        Me.lblClientVersion.TabIndex = 20
        '
        'gpbVersonReleased
        '
        Me.gpbVersonReleased.Controls.Add(Me.lblClientVersion)
        Me.gpbVersonReleased.Location = New System.Drawing.Point(2, 5)
        Me.gpbVersonReleased.Name = "gpbVersonReleased"
        Me.gpbVersonReleased.Size = New System.Drawing.Size(240, 46)
        Me.gpbVersonReleased.TabIndex = 26
        Me.gpbVersonReleased.TabStop = False
        Me.gpbVersonReleased.Text = "CLIENT VERSION"
        '
        'gpbScripmaster
        '
        Me.gpbScripmaster.Controls.Add(Me.lblScripmasterstatus)
        Me.gpbScripmaster.Location = New System.Drawing.Point(2, 306)
        Me.gpbScripmaster.Name = "gpbScripmaster"
        Me.gpbScripmaster.Size = New System.Drawing.Size(240, 137)
        Me.gpbScripmaster.TabIndex = 28
        Me.gpbScripmaster.TabStop = False
        Me.gpbScripmaster.Text = "SCRIP MASTER"
        '
        'gplDetails
        '
        Me.gplDetails.Controls.Add(Me.lblDetailstatus)
        Me.gplDetails.Location = New System.Drawing.Point(2, 491)
        Me.gplDetails.Name = "gplDetails"
        Me.gplDetails.Size = New System.Drawing.Size(240, 41)
        Me.gplDetails.TabIndex = 28
        Me.gplDetails.TabStop = False
        Me.gplDetails.Text = "SERVER DETAILS"
        '
        'gpbLastDBBackup
        '
        Me.gpbLastDBBackup.Controls.Add(Me.lblBackupStatus)
        Me.gpbLastDBBackup.Location = New System.Drawing.Point(2, 539)
        Me.gpbLastDBBackup.Name = "gpbLastDBBackup"
        Me.gpbLastDBBackup.Size = New System.Drawing.Size(240, 40)
        Me.gpbLastDBBackup.TabIndex = 29
        Me.gpbLastDBBackup.TabStop = False
        Me.gpbLastDBBackup.Text = "DATABASE BACKUP"
        '
        'grpMorningProcess
        '
        Me.grpMorningProcess.Controls.Add(Me.lblMornProcStatus)
        Me.grpMorningProcess.Location = New System.Drawing.Point(2, 584)
        Me.grpMorningProcess.Name = "grpMorningProcess"
        Me.grpMorningProcess.Size = New System.Drawing.Size(240, 40)
        Me.grpMorningProcess.TabIndex = 29
        Me.grpMorningProcess.TabStop = False
        Me.grpMorningProcess.Text = "MORNING PROCESS"
        '
        'lblMornProcStatus
        '
        Me.lblMornProcStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblMornProcStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMornProcStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMornProcStatus.ForeColor = System.Drawing.Color.Black
        Me.lblMornProcStatus.Location = New System.Drawing.Point(3, 17)
        Me.lblMornProcStatus.Name = "lblMornProcStatus"
        Me.lblMornProcStatus.Size = New System.Drawing.Size(234, 20)
        Me.lblMornProcStatus.TabIndex = 26
        '
        'gpbLastSpan
        '
        Me.gpbLastSpan.AutoSize = True
        Me.gpbLastSpan.Controls.Add(Me.GridControl1)
        Me.gpbLastSpan.Location = New System.Drawing.Point(2, 57)
        Me.gpbLastSpan.Name = "gpbLastSpan"
        Me.gpbLastSpan.Size = New System.Drawing.Size(240, 246)
        Me.gpbLastSpan.TabIndex = 27
        Me.gpbLastSpan.TabStop = False
        Me.gpbLastSpan.Text = "LAST SPAN"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GridControl1.Location = New System.Drawing.Point(3, 17)
        Me.GridControl1.LookAndFeel.SkinName = "DevExpress Dark Style"
        Me.GridControl1.LookAndFeel.UseDefaultLookAndFeel = False
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(234, 226)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        '
        'grbFOSettlement
        '
        Me.grbFOSettlement.Controls.Add(Me.lblFOSettlementStatus)
        Me.grbFOSettlement.Location = New System.Drawing.Point(2, 449)
        Me.grbFOSettlement.Name = "grbFOSettlement"
        Me.grbFOSettlement.Size = New System.Drawing.Size(240, 41)
        Me.grbFOSettlement.TabIndex = 29
        Me.grbFOSettlement.TabStop = False
        Me.grbFOSettlement.Text = "FNO SETTLEMENT RATE STATUS"
        '
        'lblFOSettlementStatus
        '
        Me.lblFOSettlementStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblFOSettlementStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFOSettlementStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFOSettlementStatus.ForeColor = System.Drawing.Color.Red
        Me.lblFOSettlementStatus.Location = New System.Drawing.Point(3, 17)
        Me.lblFOSettlementStatus.Name = "lblFOSettlementStatus"
        Me.lblFOSettlementStatus.Size = New System.Drawing.Size(234, 21)
        Me.lblFOSettlementStatus.TabIndex = 24
        '
        'frmServerStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(244, 627)
        Me.Controls.Add(Me.grbFOSettlement)
        Me.Controls.Add(Me.grpMorningProcess)
        Me.Controls.Add(Me.gpbLastDBBackup)
        Me.Controls.Add(Me.gplDetails)
        Me.Controls.Add(Me.gpbScripmaster)
        Me.Controls.Add(Me.gpbLastSpan)
        Me.Controls.Add(Me.gpbVersonReleased)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(100, 100)
        Me.MaximizeBox = False
        Me.Name = "frmServerStatus"
        Me.Text = "Server Status"
        Me.gpbVersonReleased.ResumeLayout(False)
        Me.gpbScripmaster.ResumeLayout(False)
        Me.gplDetails.ResumeLayout(False)
        Me.gpbLastDBBackup.ResumeLayout(False)
        Me.grpMorningProcess.ResumeLayout(False)
        Me.gpbLastSpan.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbFOSettlement.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblBackupStatus As System.Windows.Forms.Label
    Friend WithEvents lblDetailstatus As System.Windows.Forms.Label
    Friend WithEvents lblScripmasterstatus As System.Windows.Forms.Label
    Friend WithEvents lblClientVersion As System.Windows.Forms.Label
    Friend WithEvents gpbVersonReleased As System.Windows.Forms.GroupBox
    Friend WithEvents gpbScripmaster As System.Windows.Forms.GroupBox
    Friend WithEvents gplDetails As System.Windows.Forms.GroupBox
    Friend WithEvents gpbLastDBBackup As System.Windows.Forms.GroupBox
    Friend WithEvents grpMorningProcess As System.Windows.Forms.GroupBox
    Friend WithEvents lblMornProcStatus As System.Windows.Forms.Label
    Friend WithEvents gpbLastSpan As System.Windows.Forms.GroupBox
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents grbFOSettlement As System.Windows.Forms.GroupBox
    Friend WithEvents lblFOSettlementStatus As System.Windows.Forms.Label
End Class
