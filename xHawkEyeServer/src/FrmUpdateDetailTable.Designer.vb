<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdateDetailTable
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdateDetailTable))
        Me.c1fgServerDetail = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlDetailGrid = New System.Windows.Forms.Panel()
        Me.pnlPwd = New System.Windows.Forms.Panel()
        Me.xtbPwd = New xtb.xtb(Me.components)
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.btnok = New System.Windows.Forms.Button()
        Me.btnPwdClose = New System.Windows.Forms.Button()
        CType(Me.c1fgServerDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDetailGrid.SuspendLayout()
        Me.pnlPwd.SuspendLayout()
        Me.SuspendLayout()
        '
        'c1fgServerDetail
        '
        Me.c1fgServerDetail.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.c1fgServerDetail.ColumnInfo = "1,1,0,0,0,90,Columns:"
        Me.c1fgServerDetail.ExtendLastCol = True
        Me.c1fgServerDetail.Location = New System.Drawing.Point(-2, -2)
        Me.c1fgServerDetail.Name = "c1fgServerDetail"
        Me.c1fgServerDetail.Rows.Count = 1
        Me.c1fgServerDetail.Rows.DefaultSize = 18
        Me.c1fgServerDetail.Size = New System.Drawing.Size(212, 240)
        Me.c1fgServerDetail.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("c1fgServerDetail.Styles"))
        Me.c1fgServerDetail.TabIndex = 0
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(65, 245)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(67, 23)
        Me.btnUpdate.TabIndex = 1
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(138, 245)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(71, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'pnlDetailGrid
        '
        Me.pnlDetailGrid.Controls.Add(Me.c1fgServerDetail)
        Me.pnlDetailGrid.Controls.Add(Me.btnClose)
        Me.pnlDetailGrid.Controls.Add(Me.btnUpdate)
        Me.pnlDetailGrid.Location = New System.Drawing.Point(10, 10)
        Me.pnlDetailGrid.Name = "pnlDetailGrid"
        Me.pnlDetailGrid.Size = New System.Drawing.Size(219, 278)
        Me.pnlDetailGrid.TabIndex = 7
        '
        'pnlPwd
        '
        Me.pnlPwd.Controls.Add(Me.xtbPwd)
        Me.pnlPwd.Controls.Add(Me.lblPassword)
        Me.pnlPwd.Controls.Add(Me.btnok)
        Me.pnlPwd.Controls.Add(Me.btnPwdClose)
        Me.pnlPwd.Location = New System.Drawing.Point(7, 8)
        Me.pnlPwd.Name = "pnlPwd"
        Me.pnlPwd.Size = New System.Drawing.Size(222, 278)
        Me.pnlPwd.TabIndex = 0
        '
        'xtbPwd
        '
        Me.xtbPwd.Alignment = 0
        Me.xtbPwd.AllowNegative = False
        Me.xtbPwd.AllowSpaces = True
        Me.xtbPwd.AllowSplChars = False
        Me.xtbPwd.Appearance = 0
        Me.xtbPwd.AssocCtl = ""
        Me.xtbPwd.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPwd.BorderStyle1 = 1
        Me.xtbPwd.CaseType = xtb.xtb.eCaseType.None
        Me.xtbPwd.DataType = xtb.xtb.eDataType.[String]
        Me.xtbPwd.DateMask = "dd/mm/yyyy"
        Me.xtbPwd.DecimalPlaces = CType(2, Short)
        Me.xtbPwd.DefaultText = ""
        Me.xtbPwd.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.xtbPwd.Editable = True
        Me.xtbPwd.FieldName = ""
        Me.xtbPwd.ForeColor = System.Drawing.Color.Gray
        Me.xtbPwd.GotFocusColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPwd.Location = New System.Drawing.Point(74, 20)
        Me.xtbPwd.LockedColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.xtbPwd.LostFocusColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xtbPwd.MaintainState = True
        Me.xtbPwd.MustFillColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xtbPwd.Name = "xtbPwd"
        Me.xtbPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.xtbPwd.Persist = False
        Me.xtbPwd.RangeMax = 0.0R
        Me.xtbPwd.RangeMin = 0.0R
        Me.xtbPwd.Required = False
        Me.xtbPwd.SaveData = True
        Me.xtbPwd.Size = New System.Drawing.Size(111, 20)
        Me.xtbPwd.TabIndex = 1
        Me.xtbPwd.TabOnReturnKey = True
        Me.xtbPwd.ValidData = False
        Me.xtbPwd.ValidKeys = ""
        Me.xtbPwd.ValidKeysData = Nothing
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(14, 23)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(54, 17)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = "Password"
        Me.lblPassword.UseCompatibleTextRendering = True
        '
        'btnok
        '
        Me.btnok.Location = New System.Drawing.Point(74, 55)
        Me.btnok.Name = "btnok"
        Me.btnok.Size = New System.Drawing.Size(51, 23)
        Me.btnok.TabIndex = 2
        Me.btnok.Text = "OK"
        Me.btnok.UseVisualStyleBackColor = True
        '
        'btnPwdClose
        '
        Me.btnPwdClose.Location = New System.Drawing.Point(130, 55)
        Me.btnPwdClose.Name = "btnPwdClose"
        Me.btnPwdClose.Size = New System.Drawing.Size(55, 23)
        Me.btnPwdClose.TabIndex = 3
        Me.btnPwdClose.Text = "Close"
        Me.btnPwdClose.UseVisualStyleBackColor = True
        '
        'frmUpdateDetailTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Azure
        Me.ClientSize = New System.Drawing.Size(233, 290)
        Me.Controls.Add(Me.pnlPwd)
        Me.Controls.Add(Me.pnlDetailGrid)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdateDetailTable"
        Me.Text = "Update Detail Table"
        CType(Me.c1fgServerDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDetailGrid.ResumeLayout(False)
        Me.pnlPwd.ResumeLayout(False)
        Me.pnlPwd.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents c1fgServerDetail As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlDetailGrid As System.Windows.Forms.Panel
    Friend WithEvents pnlPwd As System.Windows.Forms.Panel
    Friend WithEvents xtbPwd As xtb.xtb
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents btnok As System.Windows.Forms.Button
    Friend WithEvents btnPwdClose As System.Windows.Forms.Button
End Class
