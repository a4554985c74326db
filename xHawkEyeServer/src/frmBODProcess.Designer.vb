<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBODProcess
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBODProcess))
        Me.btnMasterDataImport = New System.Windows.Forms.Button
        Me.btnScripMasterImport = New System.Windows.Forms.Button
        Me.btnBhavCopyImport = New System.Windows.Forms.Button
        Me.btnMarginDataImport = New System.Windows.Forms.Button
        Me.btnHoldingDataImport = New System.Windows.Forms.Button
        Me.btnSPANImport = New System.Windows.Forms.Button
        Me.btnLedBalImport = New System.Windows.Forms.Button
        Me.c1fgUploadData = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.btnImport = New System.Windows.Forms.Button
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPositionFilesImport = New System.Windows.Forms.Button
        Me.btnOtherDailyFiles = New System.Windows.Forms.Button
        Me.btnMonthlyFiles = New System.Windows.Forms.Button
        Me.btnMyUploads = New System.Windows.Forms.Button
        Me.pgb = New System.Windows.Forms.ProgressBar
        Me.lblUploadType = New System.Windows.Forms.Label
        CType(Me.c1fgUploadData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnMasterDataImport
        '
        Me.btnMasterDataImport.Location = New System.Drawing.Point(12, 12)
        Me.btnMasterDataImport.Name = "btnMasterDataImport"
        Me.btnMasterDataImport.Size = New System.Drawing.Size(136, 23)
        Me.btnMasterDataImport.TabIndex = 1
        Me.btnMasterDataImport.Text = "Import Master Data"
        Me.btnMasterDataImport.UseVisualStyleBackColor = True
        '
        'btnScripMasterImport
        '
        Me.btnScripMasterImport.Location = New System.Drawing.Point(12, 41)
        Me.btnScripMasterImport.Name = "btnScripMasterImport"
        Me.btnScripMasterImport.Size = New System.Drawing.Size(136, 23)
        Me.btnScripMasterImport.TabIndex = 2
        Me.btnScripMasterImport.Text = "Import Scrip Master"
        Me.btnScripMasterImport.UseVisualStyleBackColor = True
        '
        'btnBhavCopyImport
        '
        Me.btnBhavCopyImport.Location = New System.Drawing.Point(12, 70)
        Me.btnBhavCopyImport.Name = "btnBhavCopyImport"
        Me.btnBhavCopyImport.Size = New System.Drawing.Size(136, 23)
        Me.btnBhavCopyImport.TabIndex = 3
        Me.btnBhavCopyImport.Text = "Import Bhav Copy"
        Me.btnBhavCopyImport.UseVisualStyleBackColor = True
        '
        'btnMarginDataImport
        '
        Me.btnMarginDataImport.Location = New System.Drawing.Point(12, 99)
        Me.btnMarginDataImport.Name = "btnMarginDataImport"
        Me.btnMarginDataImport.Size = New System.Drawing.Size(136, 23)
        Me.btnMarginDataImport.TabIndex = 4
        Me.btnMarginDataImport.Text = "Import Margin Data"
        Me.btnMarginDataImport.UseVisualStyleBackColor = True
        '
        'btnHoldingDataImport
        '
        Me.btnHoldingDataImport.Location = New System.Drawing.Point(12, 128)
        Me.btnHoldingDataImport.Name = "btnHoldingDataImport"
        Me.btnHoldingDataImport.Size = New System.Drawing.Size(136, 23)
        Me.btnHoldingDataImport.TabIndex = 5
        Me.btnHoldingDataImport.Text = "Import Holding Data"
        Me.btnHoldingDataImport.UseVisualStyleBackColor = True
        '
        'btnSPANImport
        '
        Me.btnSPANImport.Location = New System.Drawing.Point(12, 184)
        Me.btnSPANImport.Name = "btnSPANImport"
        Me.btnSPANImport.Size = New System.Drawing.Size(136, 23)
        Me.btnSPANImport.TabIndex = 6
        Me.btnSPANImport.Text = "Import SPAN"
        Me.btnSPANImport.UseVisualStyleBackColor = True
        '
        'btnLedBalImport
        '
        Me.btnLedBalImport.Location = New System.Drawing.Point(12, 213)
        Me.btnLedBalImport.Name = "btnLedBalImport"
        Me.btnLedBalImport.Size = New System.Drawing.Size(136, 23)
        Me.btnLedBalImport.TabIndex = 7
        Me.btnLedBalImport.Text = "Import Ledger Balances"
        Me.btnLedBalImport.UseVisualStyleBackColor = True
        '
        'c1fgUploadData
        '
        Me.c1fgUploadData.ColumnInfo = "7,0,0,0,0,90,Columns:"
        Me.c1fgUploadData.Location = New System.Drawing.Point(169, 28)
        Me.c1fgUploadData.Name = "c1fgUploadData"
        Me.c1fgUploadData.Rows.Count = 1
        Me.c1fgUploadData.Rows.DefaultSize = 18
        Me.c1fgUploadData.Size = New System.Drawing.Size(580, 270)
        Me.c1fgUploadData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgUploadData.Styles"))
        Me.c1fgUploadData.TabIndex = 11
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(169, 300)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(79, 23)
        Me.btnImport.TabIndex = 12
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Checked = True
        Me.chkSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelectAll.Location = New System.Drawing.Point(169, 8)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(69, 17)
        Me.chkSelectAll.TabIndex = 13
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(386, 320)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(14, 13)
        Me.lblStatus.TabIndex = 14
        Me.lblStatus.Text = "x"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(254, 300)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(79, 23)
        Me.btnClose.TabIndex = 15
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPositionFilesImport
        '
        Me.btnPositionFilesImport.Location = New System.Drawing.Point(12, 157)
        Me.btnPositionFilesImport.Name = "btnPositionFilesImport"
        Me.btnPositionFilesImport.Size = New System.Drawing.Size(136, 23)
        Me.btnPositionFilesImport.TabIndex = 16
        Me.btnPositionFilesImport.Text = "Import Position Files"
        Me.btnPositionFilesImport.UseVisualStyleBackColor = True
        '
        'btnOtherDailyFiles
        '
        Me.btnOtherDailyFiles.Location = New System.Drawing.Point(12, 242)
        Me.btnOtherDailyFiles.Name = "btnOtherDailyFiles"
        Me.btnOtherDailyFiles.Size = New System.Drawing.Size(136, 23)
        Me.btnOtherDailyFiles.TabIndex = 8
        Me.btnOtherDailyFiles.Text = "Other Daily Files"
        Me.btnOtherDailyFiles.UseVisualStyleBackColor = True
        '
        'btnMonthlyFiles
        '
        Me.btnMonthlyFiles.Location = New System.Drawing.Point(12, 271)
        Me.btnMonthlyFiles.Name = "btnMonthlyFiles"
        Me.btnMonthlyFiles.Size = New System.Drawing.Size(136, 23)
        Me.btnMonthlyFiles.TabIndex = 9
        Me.btnMonthlyFiles.Text = "Monthly Files"
        Me.btnMonthlyFiles.UseVisualStyleBackColor = True
        '
        'btnMyUploads
        '
        Me.btnMyUploads.Location = New System.Drawing.Point(12, 300)
        Me.btnMyUploads.Name = "btnMyUploads"
        Me.btnMyUploads.Size = New System.Drawing.Size(136, 23)
        Me.btnMyUploads.TabIndex = 10
        Me.btnMyUploads.Text = "My Uploads"
        Me.btnMyUploads.UseVisualStyleBackColor = True
        '
        'pgb
        '
        Me.pgb.Location = New System.Drawing.Point(386, 304)
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(304, 10)
        Me.pgb.TabIndex = 17
        Me.pgb.Visible = False
        '
        'lblUploadType
        '
        Me.lblUploadType.AutoSize = True
        Me.lblUploadType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUploadType.Location = New System.Drawing.Point(275, 10)
        Me.lblUploadType.Name = "lblUploadType"
        Me.lblUploadType.Size = New System.Drawing.Size(14, 13)
        Me.lblUploadType.TabIndex = 18
        Me.lblUploadType.Text = "|"
        '
        'frmBODProcess
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(762, 338)
        Me.Controls.Add(Me.lblUploadType)
        Me.Controls.Add(Me.pgb)
        Me.Controls.Add(Me.btnPositionFilesImport)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.c1fgUploadData)
        Me.Controls.Add(Me.btnMyUploads)
        Me.Controls.Add(Me.btnMonthlyFiles)
        Me.Controls.Add(Me.btnOtherDailyFiles)
        Me.Controls.Add(Me.btnLedBalImport)
        Me.Controls.Add(Me.btnSPANImport)
        Me.Controls.Add(Me.btnHoldingDataImport)
        Me.Controls.Add(Me.btnMarginDataImport)
        Me.Controls.Add(Me.btnBhavCopyImport)
        Me.Controls.Add(Me.btnScripMasterImport)
        Me.Controls.Add(Me.btnMasterDataImport)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(770, 365)
        Me.Name = "frmBODProcess"
        Me.Text = "BOD Process"
        Me.TransparencyKey = System.Drawing.Color.Transparent
        CType(Me.c1fgUploadData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnMasterDataImport As System.Windows.Forms.Button
    Friend WithEvents btnScripMasterImport As System.Windows.Forms.Button
    Friend WithEvents btnBhavCopyImport As System.Windows.Forms.Button
    Friend WithEvents btnMarginDataImport As System.Windows.Forms.Button
    Friend WithEvents btnHoldingDataImport As System.Windows.Forms.Button
    Friend WithEvents btnSPANImport As System.Windows.Forms.Button
    Friend WithEvents btnLedBalImport As System.Windows.Forms.Button
    Friend WithEvents c1fgUploadData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPositionFilesImport As System.Windows.Forms.Button
    Friend WithEvents btnOtherDailyFiles As System.Windows.Forms.Button
    Friend WithEvents btnMonthlyFiles As System.Windows.Forms.Button
    Friend WithEvents btnMyUploads As System.Windows.Forms.Button
    Friend WithEvents pgb As System.Windows.Forms.ProgressBar
    Friend WithEvents lblUploadType As System.Windows.Forms.Label
End Class
