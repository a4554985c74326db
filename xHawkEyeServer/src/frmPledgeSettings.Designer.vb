<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPledgeSettings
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmb_ValuesIn = New System.Windows.Forms.ComboBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnProc1 = New System.Windows.Forms.Button()
        Me.btnUnpledge = New System.Windows.Forms.Button()
        Me.chkCredit = New DevExpress.XtraEditors.CheckEdit()
        Me.chkDebitAll = New DevExpress.XtraEditors.CheckEdit()
        Me.btnProcMTF = New System.Windows.Forms.Button()
        Me.dtpProcDate = New System.Windows.Forms.DateTimePicker()
        Me.grdPledgeSettings = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.chbBenUnPledge = New System.Windows.Forms.CheckBox()
        Me.chbPledgeConsider = New System.Windows.Forms.CheckBox()
        Me.btnWipeOut = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbNoScripLimit = New System.Windows.Forms.RadioButton()
        Me.rbPortfolioLimit = New System.Windows.Forms.RadioButton()
        Me.rbManual = New System.Windows.Forms.RadioButton()
        Me.rbSoftware = New System.Windows.Forms.RadioButton()
        Me.chbCompLimit = New System.Windows.Forms.CheckBox()
        Me.btnRevert = New System.Windows.Forms.Button()
        CType(Me.chkCredit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDebitAll.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdPledgeSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(5, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Values In"
        '
        'cmb_ValuesIn
        '
        Me.cmb_ValuesIn.Location = New System.Drawing.Point(76, 12)
        Me.cmb_ValuesIn.Name = "cmb_ValuesIn"
        Me.cmb_ValuesIn.Size = New System.Drawing.Size(85, 21)
        Me.cmb_ValuesIn.TabIndex = 17
        Me.cmb_ValuesIn.Text = "Lakh"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblStatus.ForeColor = System.Drawing.Color.White
        Me.lblStatus.Location = New System.Drawing.Point(168, 17)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(44, 13)
        Me.lblStatus.TabIndex = 21
        Me.lblStatus.Text = "Label2"
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.Color.Black
        Me.btnUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnUpdate.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnUpdate.Location = New System.Drawing.Point(5, 38)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(62, 23)
        Me.btnUpdate.TabIndex = 22
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Black
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(77, 38)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(63, 23)
        Me.btnClose.TabIndex = 23
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnProc1
        '
        Me.btnProc1.BackColor = System.Drawing.Color.Black
        Me.btnProc1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnProc1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnProc1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnProc1.Location = New System.Drawing.Point(5, 172)
        Me.btnProc1.Name = "btnProc1"
        Me.btnProc1.Size = New System.Drawing.Size(90, 23)
        Me.btnProc1.TabIndex = 24
        Me.btnProc1.Text = "Pledge Process"
        Me.btnProc1.UseVisualStyleBackColor = False
        '
        'btnUnpledge
        '
        Me.btnUnpledge.BackColor = System.Drawing.Color.Black
        Me.btnUnpledge.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnpledge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnUnpledge.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnUnpledge.Location = New System.Drawing.Point(105, 172)
        Me.btnUnpledge.Name = "btnUnpledge"
        Me.btnUnpledge.Size = New System.Drawing.Size(102, 23)
        Me.btnUnpledge.TabIndex = 25
        Me.btnUnpledge.Text = "UnPledge Process"
        Me.btnUnpledge.UseVisualStyleBackColor = False
        '
        'chkCredit
        '
        Me.chkCredit.Location = New System.Drawing.Point(116, 234)
        Me.chkCredit.Name = "chkCredit"
        Me.chkCredit.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkCredit.Properties.Appearance.ForeColor = System.Drawing.Color.White
        Me.chkCredit.Properties.Appearance.Options.UseFont = True
        Me.chkCredit.Properties.Appearance.Options.UseForeColor = True
        Me.chkCredit.Properties.Caption = "Credit"
        Me.chkCredit.Size = New System.Drawing.Size(56, 19)
        Me.chkCredit.TabIndex = 26
        Me.chkCredit.Visible = False
        '
        'chkDebitAll
        '
        Me.chkDebitAll.Location = New System.Drawing.Point(139, 234)
        Me.chkDebitAll.Name = "chkDebitAll"
        Me.chkDebitAll.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chkDebitAll.Properties.Appearance.ForeColor = System.Drawing.Color.White
        Me.chkDebitAll.Properties.Appearance.Options.UseFont = True
        Me.chkDebitAll.Properties.Appearance.Options.UseForeColor = True
        Me.chkDebitAll.Properties.Caption = "DebitAll"
        Me.chkDebitAll.Size = New System.Drawing.Size(65, 19)
        Me.chkDebitAll.TabIndex = 27
        Me.chkDebitAll.Visible = False
        '
        'btnProcMTF
        '
        Me.btnProcMTF.BackColor = System.Drawing.Color.Black
        Me.btnProcMTF.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnProcMTF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnProcMTF.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnProcMTF.Location = New System.Drawing.Point(114, 236)
        Me.btnProcMTF.Name = "btnProcMTF"
        Me.btnProcMTF.Size = New System.Drawing.Size(90, 23)
        Me.btnProcMTF.TabIndex = 28
        Me.btnProcMTF.Text = "MTF Pledge"
        Me.btnProcMTF.UseVisualStyleBackColor = False
        '
        'dtpProcDate
        '
        Me.dtpProcDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpProcDate.Location = New System.Drawing.Point(87, 221)
        Me.dtpProcDate.Name = "dtpProcDate"
        Me.dtpProcDate.Size = New System.Drawing.Size(76, 21)
        Me.dtpProcDate.TabIndex = 29
        '
        'grdPledgeSettings
        '
        Me.grdPledgeSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdPledgeSettings.EmbeddedNavigator.Appearance.BackColor = System.Drawing.Color.Black
        Me.grdPledgeSettings.EmbeddedNavigator.Appearance.Options.UseBackColor = True
        Me.grdPledgeSettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grdPledgeSettings.Location = New System.Drawing.Point(0, 195)
        Me.grdPledgeSettings.LookAndFeel.SkinName = "Blue"
        Me.grdPledgeSettings.MainView = Me.GridView1
        Me.grdPledgeSettings.Name = "grdPledgeSettings"
        Me.grdPledgeSettings.Size = New System.Drawing.Size(415, 163)
        Me.grdPledgeSettings.TabIndex = 73
        Me.grdPledgeSettings.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.ColumnFilterButton.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.ColumnFilterButton.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.ColumnFilterButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.ColumnFilterButton.Options.UseBackColor = True
        Me.GridView1.Appearance.ColumnFilterButton.Options.UseBorderColor = True
        Me.GridView1.Appearance.ColumnFilterButton.Options.UseForeColor = True
        Me.GridView1.Appearance.ColumnFilterButtonActive.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.ColumnFilterButtonActive.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.ColumnFilterButtonActive.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.ColumnFilterButtonActive.Options.UseBackColor = True
        Me.GridView1.Appearance.ColumnFilterButtonActive.Options.UseBorderColor = True
        Me.GridView1.Appearance.ColumnFilterButtonActive.Options.UseForeColor = True
        Me.GridView1.Appearance.Empty.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.Empty.BackColor2 = System.Drawing.Color.Black
        Me.GridView1.Appearance.Empty.ForeColor = System.Drawing.Color.White
        Me.GridView1.Appearance.Empty.Options.UseBackColor = True
        Me.GridView1.Appearance.Empty.Options.UseForeColor = True
        Me.GridView1.Appearance.EvenRow.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.EvenRow.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.EvenRow.Options.UseBackColor = True
        Me.GridView1.Appearance.EvenRow.Options.UseBorderColor = True
        Me.GridView1.Appearance.FilterCloseButton.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FilterCloseButton.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FilterCloseButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.FilterCloseButton.Options.UseBackColor = True
        Me.GridView1.Appearance.FilterCloseButton.Options.UseBorderColor = True
        Me.GridView1.Appearance.FilterCloseButton.Options.UseForeColor = True
        Me.GridView1.Appearance.FilterPanel.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FilterPanel.BackColor2 = System.Drawing.Color.Black
        Me.GridView1.Appearance.FilterPanel.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FilterPanel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.FilterPanel.Options.UseBackColor = True
        Me.GridView1.Appearance.FilterPanel.Options.UseBorderColor = True
        Me.GridView1.Appearance.FilterPanel.Options.UseForeColor = True
        Me.GridView1.Appearance.FixedLine.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FixedLine.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FixedLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.FixedLine.Options.UseBackColor = True
        Me.GridView1.Appearance.FixedLine.Options.UseBorderColor = True
        Me.GridView1.Appearance.FixedLine.Options.UseForeColor = True
        Me.GridView1.Appearance.FocusedCell.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FocusedCell.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FocusedCell.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.FocusedCell.Options.UseBackColor = True
        Me.GridView1.Appearance.FocusedCell.Options.UseBorderColor = True
        Me.GridView1.Appearance.FocusedCell.Options.UseForeColor = True
        Me.GridView1.Appearance.FocusedRow.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FocusedRow.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FocusedRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.FocusedRow.Options.UseBackColor = True
        Me.GridView1.Appearance.FocusedRow.Options.UseBorderColor = True
        Me.GridView1.Appearance.FocusedRow.Options.UseForeColor = True
        Me.GridView1.Appearance.FooterPanel.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FooterPanel.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.FooterPanel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.FooterPanel.Options.UseBackColor = True
        Me.GridView1.Appearance.FooterPanel.Options.UseBorderColor = True
        Me.GridView1.Appearance.FooterPanel.Options.UseForeColor = True
        Me.GridView1.Appearance.GroupButton.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupButton.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.GroupButton.Options.UseBackColor = True
        Me.GridView1.Appearance.GroupButton.Options.UseBorderColor = True
        Me.GridView1.Appearance.GroupButton.Options.UseForeColor = True
        Me.GridView1.Appearance.GroupFooter.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupFooter.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupFooter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.GroupFooter.Options.UseBackColor = True
        Me.GridView1.Appearance.GroupFooter.Options.UseBorderColor = True
        Me.GridView1.Appearance.GroupFooter.Options.UseForeColor = True
        Me.GridView1.Appearance.GroupPanel.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupPanel.BackColor2 = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupPanel.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupPanel.ForeColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupPanel.Options.UseBackColor = True
        Me.GridView1.Appearance.GroupPanel.Options.UseBorderColor = True
        Me.GridView1.Appearance.GroupPanel.Options.UseForeColor = True
        Me.GridView1.Appearance.GroupRow.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupRow.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.GroupRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.GroupRow.Options.UseBackColor = True
        Me.GridView1.Appearance.GroupRow.Options.UseBorderColor = True
        Me.GridView1.Appearance.GroupRow.Options.UseForeColor = True
        Me.GridView1.Appearance.HeaderPanel.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.HeaderPanel.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.HeaderPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GridView1.Appearance.HeaderPanel.ForeColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.HeaderPanel.Options.UseBackColor = True
        Me.GridView1.Appearance.HeaderPanel.Options.UseBorderColor = True
        Me.GridView1.Appearance.HeaderPanel.Options.UseFont = True
        Me.GridView1.Appearance.HeaderPanel.Options.UseForeColor = True
        Me.GridView1.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.HideSelectionRow.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.HideSelectionRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.GridView1.Appearance.HideSelectionRow.Options.UseBorderColor = True
        Me.GridView1.Appearance.HideSelectionRow.Options.UseForeColor = True
        Me.GridView1.Appearance.HorzLine.BackColor = System.Drawing.Color.White
        Me.GridView1.Appearance.HorzLine.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.HorzLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.HorzLine.Options.UseBackColor = True
        Me.GridView1.Appearance.HorzLine.Options.UseBorderColor = True
        Me.GridView1.Appearance.HorzLine.Options.UseForeColor = True
        Me.GridView1.Appearance.OddRow.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.OddRow.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.OddRow.Options.UseBackColor = True
        Me.GridView1.Appearance.OddRow.Options.UseBorderColor = True
        Me.GridView1.Appearance.Preview.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.Preview.Font = New System.Drawing.Font("Verdana", 7.5!)
        Me.GridView1.Appearance.Preview.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.Preview.Options.UseBackColor = True
        Me.GridView1.Appearance.Preview.Options.UseFont = True
        Me.GridView1.Appearance.Preview.Options.UseForeColor = True
        Me.GridView1.Appearance.Row.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.Row.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.Row.Options.UseBackColor = True
        Me.GridView1.Appearance.Row.Options.UseForeColor = True
        Me.GridView1.Appearance.RowSeparator.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.RowSeparator.BackColor2 = System.Drawing.Color.Black
        Me.GridView1.Appearance.RowSeparator.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.RowSeparator.Options.UseBackColor = True
        Me.GridView1.Appearance.RowSeparator.Options.UseForeColor = True
        Me.GridView1.Appearance.SelectedRow.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.SelectedRow.BorderColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.SelectedRow.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GridView1.Appearance.SelectedRow.Options.UseBackColor = True
        Me.GridView1.Appearance.SelectedRow.Options.UseBorderColor = True
        Me.GridView1.Appearance.SelectedRow.Options.UseForeColor = True
        Me.GridView1.Appearance.TopNewRow.BackColor = System.Drawing.Color.White
        Me.GridView1.Appearance.TopNewRow.Options.UseBackColor = True
        Me.GridView1.Appearance.VertLine.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.VertLine.Options.UseBackColor = True
        Me.GridView1.Appearance.ViewCaption.BackColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.ViewCaption.BackColor2 = System.Drawing.Color.Black
        Me.GridView1.Appearance.ViewCaption.Options.UseBackColor = True
        Me.GridView1.GridControl = Me.grdPledgeSettings
        Me.GridView1.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleAlways
        Me.GridView1.HorzScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsNavigation.AutoMoveRowFocus = False
        Me.GridView1.OptionsPrint.UsePrintStyles = True
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 339)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(416, 22)
        Me.StatusStrip1.TabIndex = 74
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'chbBenUnPledge
        '
        Me.chbBenUnPledge.AutoSize = True
        Me.chbBenUnPledge.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chbBenUnPledge.ForeColor = System.Drawing.Color.White
        Me.chbBenUnPledge.Location = New System.Drawing.Point(6, 86)
        Me.chbBenUnPledge.Name = "chbBenUnPledge"
        Me.chbBenUnPledge.Size = New System.Drawing.Size(285, 17)
        Me.chbBenUnPledge.TabIndex = 75
        Me.chbBenUnPledge.Text = "Benefit Of UnPledge in Today's Pledge Process"
        Me.chbBenUnPledge.UseVisualStyleBackColor = True
        '
        'chbPledgeConsider
        '
        Me.chbPledgeConsider.AutoSize = True
        Me.chbPledgeConsider.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chbPledgeConsider.ForeColor = System.Drawing.Color.White
        Me.chbPledgeConsider.Location = New System.Drawing.Point(6, 67)
        Me.chbPledgeConsider.Name = "chbPledgeConsider"
        Me.chbPledgeConsider.Size = New System.Drawing.Size(363, 17)
        Me.chbPledgeConsider.TabIndex = 76
        Me.chbPledgeConsider.Text = "Already Pledged to be Considered in Current Pledge Process"
        Me.chbPledgeConsider.UseVisualStyleBackColor = True
        '
        'btnWipeOut
        '
        Me.btnWipeOut.BackColor = System.Drawing.Color.Black
        Me.btnWipeOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWipeOut.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnWipeOut.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnWipeOut.Location = New System.Drawing.Point(220, 171)
        Me.btnWipeOut.Name = "btnWipeOut"
        Me.btnWipeOut.Size = New System.Drawing.Size(90, 23)
        Me.btnWipeOut.TabIndex = 77
        Me.btnWipeOut.Text = "Wipe Out"
        Me.btnWipeOut.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.btnUnpledge)
        Me.GroupBox1.Controls.Add(Me.lblStatus)
        Me.GroupBox1.Controls.Add(Me.btnWipeOut)
        Me.GroupBox1.Controls.Add(Me.btnProc1)
        Me.GroupBox1.Controls.Add(Me.chbCompLimit)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmb_ValuesIn)
        Me.GroupBox1.Controls.Add(Me.chbPledgeConsider)
        Me.GroupBox1.Controls.Add(Me.btnUpdate)
        Me.GroupBox1.Controls.Add(Me.chbBenUnPledge)
        Me.GroupBox1.Controls.Add(Me.btnClose)
        Me.GroupBox1.Location = New System.Drawing.Point(2, -6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(413, 200)
        Me.GroupBox1.TabIndex = 78
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbNoScripLimit)
        Me.GroupBox2.Controls.Add(Me.rbPortfolioLimit)
        Me.GroupBox2.Controls.Add(Me.rbManual)
        Me.GroupBox2.Controls.Add(Me.rbSoftware)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 120)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(253, 48)
        Me.GroupBox2.TabIndex = 84
        Me.GroupBox2.TabStop = False
        '
        'rbNoScripLimit
        '
        Me.rbNoScripLimit.AutoSize = True
        Me.rbNoScripLimit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.rbNoScripLimit.ForeColor = System.Drawing.Color.White
        Me.rbNoScripLimit.Location = New System.Drawing.Point(141, 29)
        Me.rbNoScripLimit.Name = "rbNoScripLimit"
        Me.rbNoScripLimit.Size = New System.Drawing.Size(94, 17)
        Me.rbNoScripLimit.TabIndex = 85
        Me.rbNoScripLimit.TabStop = True
        Me.rbNoScripLimit.Text = "Ignore Limit"
        Me.rbNoScripLimit.UseVisualStyleBackColor = True
        '
        'rbPortfolioLimit
        '
        Me.rbPortfolioLimit.AutoSize = True
        Me.rbPortfolioLimit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.rbPortfolioLimit.ForeColor = System.Drawing.Color.White
        Me.rbPortfolioLimit.Location = New System.Drawing.Point(7, 29)
        Me.rbPortfolioLimit.Name = "rbPortfolioLimit"
        Me.rbPortfolioLimit.Size = New System.Drawing.Size(131, 17)
        Me.rbPortfolioLimit.TabIndex = 84
        Me.rbPortfolioLimit.TabStop = True
        Me.rbPortfolioLimit.Text = "Max Portfolio Limit"
        Me.rbPortfolioLimit.UseVisualStyleBackColor = True
        '
        'rbManual
        '
        Me.rbManual.AutoSize = True
        Me.rbManual.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.rbManual.ForeColor = System.Drawing.Color.White
        Me.rbManual.Location = New System.Drawing.Point(7, 9)
        Me.rbManual.Name = "rbManual"
        Me.rbManual.Size = New System.Drawing.Size(66, 17)
        Me.rbManual.TabIndex = 82
        Me.rbManual.TabStop = True
        Me.rbManual.Text = "Manual"
        Me.rbManual.UseVisualStyleBackColor = True
        '
        'rbSoftware
        '
        Me.rbSoftware.AutoSize = True
        Me.rbSoftware.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.rbSoftware.ForeColor = System.Drawing.Color.White
        Me.rbSoftware.Location = New System.Drawing.Point(141, 9)
        Me.rbSoftware.Name = "rbSoftware"
        Me.rbSoftware.Size = New System.Drawing.Size(76, 17)
        Me.rbSoftware.TabIndex = 83
        Me.rbSoftware.TabStop = True
        Me.rbSoftware.Text = "Software"
        Me.rbSoftware.UseVisualStyleBackColor = True
        '
        'chbCompLimit
        '
        Me.chbCompLimit.AutoSize = True
        Me.chbCompLimit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.chbCompLimit.ForeColor = System.Drawing.Color.White
        Me.chbCompLimit.Location = New System.Drawing.Point(6, 105)
        Me.chbCompLimit.Name = "chbCompLimit"
        Me.chbCompLimit.Size = New System.Drawing.Size(222, 17)
        Me.chbCompLimit.TabIndex = 81
        Me.chbCompLimit.Text = "Exclude Morning Pledged Valuation"
        Me.chbCompLimit.UseVisualStyleBackColor = True
        '
        'btnRevert
        '
        Me.btnRevert.BackColor = System.Drawing.Color.Black
        Me.btnRevert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRevert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnRevert.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRevert.Location = New System.Drawing.Point(52, 265)
        Me.btnRevert.Name = "btnRevert"
        Me.btnRevert.Size = New System.Drawing.Size(90, 23)
        Me.btnRevert.TabIndex = 78
        Me.btnRevert.Text = "Revert"
        Me.btnRevert.UseVisualStyleBackColor = False
        '
        'frmPledgeSettings
        '
        Me.Appearance.BackColor = System.Drawing.Color.Black
        Me.Appearance.Options.UseBackColor = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(416, 361)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grdPledgeSettings)
        Me.Controls.Add(Me.btnRevert)
        Me.Controls.Add(Me.chkDebitAll)
        Me.Controls.Add(Me.chkCredit)
        Me.Controls.Add(Me.btnProcMTF)
        Me.Controls.Add(Me.dtpProcDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPledgeSettings"
        Me.Text = "Pledge Settings"
        CType(Me.chkCredit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDebitAll.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdPledgeSettings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmb_ValuesIn As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnProc1 As System.Windows.Forms.Button
    Friend WithEvents btnUnpledge As System.Windows.Forms.Button
    Friend WithEvents chkCredit As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkDebitAll As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnProcMTF As System.Windows.Forms.Button
    Friend WithEvents dtpProcDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents grdPledgeSettings As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents chbBenUnPledge As System.Windows.Forms.CheckBox
    Friend WithEvents chbPledgeConsider As System.Windows.Forms.CheckBox
    Friend WithEvents btnWipeOut As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnRevert As System.Windows.Forms.Button
    Friend WithEvents chbCompLimit As System.Windows.Forms.CheckBox
    Friend WithEvents rbManual As System.Windows.Forms.RadioButton
    Friend WithEvents rbSoftware As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbPortfolioLimit As System.Windows.Forms.RadioButton
    Friend WithEvents rbNoScripLimit As System.Windows.Forms.RadioButton
End Class
