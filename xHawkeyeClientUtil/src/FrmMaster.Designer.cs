namespace xHawkeyeClientUtil
{
    partial class frmMaster
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.pnlTender = new System.Windows.Forms.Panel();
            this.cmbTenderStatus = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lblTenderStatus = new DevExpress.XtraEditors.LabelControl();
            this.cmbTenderSeg = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lblTenderSeg = new System.Windows.Forms.Label();
            this.cmbTenderType = new System.Windows.Forms.ComboBox();
            this.xtbTenderNoOfDays = new xtb.xtb(this.components);
            this.lblTenderNoOfDays = new System.Windows.Forms.Label();
            this.xtbTenderMgnRatePerc = new xtb.xtb(this.components);
            this.lblTenderMarginRate = new System.Windows.Forms.Label();
            this.lblTenderType = new System.Windows.Forms.Label();
            this.xtbTenderSymbol = new xtb.xtb(this.components);
            this.lblTenderSymbol = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.pnlMember = new System.Windows.Forms.Panel();
            this.cmbExchMemberStatus = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lblExchMemberStatus = new DevExpress.XtraEditors.LabelControl();
            this.cmbExchMemberSeg = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lblExchMemberName = new System.Windows.Forms.Label();
            this.xtbExchMemberName = new xtb.xtb(this.components);
            this.lblExchMemberID = new System.Windows.Forms.Label();
            this.xtbExchMemberID = new xtb.xtb(this.components);
            this.lblExchMemberSeg = new System.Windows.Forms.Label();
            this.pnlHoliday = new System.Windows.Forms.Panel();
            this.deHolidateDate = new DevExpress.XtraEditors.DateEdit();
            this.cboHolidayStatus = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lblHolidayStatus = new DevExpress.XtraEditors.LabelControl();
            this.cmbHolidaySeg = new DevExpress.XtraEditors.ComboBoxEdit();
            this.lblHolidayDate = new System.Windows.Forms.Label();
            this.lblHolidayDesc = new System.Windows.Forms.Label();
            this.xtbHolidayDesc = new xtb.xtb(this.components);
            this.lblHolidaySeg = new System.Windows.Forms.Label();
            this.pnlBtn = new System.Windows.Forms.Panel();
            this.pnlTender.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbTenderStatus.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbTenderSeg.Properties)).BeginInit();
            this.pnlMember.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbExchMemberStatus.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbExchMemberSeg.Properties)).BeginInit();
            this.pnlHoliday.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.deHolidateDate.Properties.VistaTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.deHolidateDate.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboHolidayStatus.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbHolidaySeg.Properties)).BeginInit();
            this.pnlBtn.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlTender
            // 
            this.pnlTender.Controls.Add(this.cmbTenderStatus);
            this.pnlTender.Controls.Add(this.lblTenderStatus);
            this.pnlTender.Controls.Add(this.cmbTenderSeg);
            this.pnlTender.Controls.Add(this.lblTenderSeg);
            this.pnlTender.Controls.Add(this.cmbTenderType);
            this.pnlTender.Controls.Add(this.xtbTenderNoOfDays);
            this.pnlTender.Controls.Add(this.lblTenderNoOfDays);
            this.pnlTender.Controls.Add(this.xtbTenderMgnRatePerc);
            this.pnlTender.Controls.Add(this.lblTenderMarginRate);
            this.pnlTender.Controls.Add(this.lblTenderType);
            this.pnlTender.Controls.Add(this.xtbTenderSymbol);
            this.pnlTender.Controls.Add(this.lblTenderSymbol);
            this.pnlTender.Location = new System.Drawing.Point(-1, 0);
            this.pnlTender.Name = "pnlTender";
            this.pnlTender.Size = new System.Drawing.Size(700, 70);
            this.pnlTender.TabIndex = 0;
            this.pnlTender.Visible = false;
            // 
            // cmbTenderStatus
            // 
            this.cmbTenderStatus.Location = new System.Drawing.Point(533, 39);
            this.cmbTenderStatus.Name = "cmbTenderStatus";
            this.cmbTenderStatus.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cmbTenderStatus.Size = new System.Drawing.Size(102, 20);
            this.cmbTenderStatus.TabIndex = 11;
            // 
            // lblTenderStatus
            // 
            this.lblTenderStatus.Location = new System.Drawing.Point(493, 42);
            this.lblTenderStatus.Name = "lblTenderStatus";
            this.lblTenderStatus.Size = new System.Drawing.Size(31, 13);
            this.lblTenderStatus.TabIndex = 10;
            this.lblTenderStatus.Text = "Status";
            // 
            // cmbTenderSeg
            // 
            this.cmbTenderSeg.Location = new System.Drawing.Point(67, 12);
            this.cmbTenderSeg.Name = "cmbTenderSeg";
            this.cmbTenderSeg.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cmbTenderSeg.Size = new System.Drawing.Size(112, 20);
            this.cmbTenderSeg.TabIndex = 1;
            // 
            // lblTenderSeg
            // 
            this.lblTenderSeg.AutoSize = true;
            this.lblTenderSeg.ForeColor = System.Drawing.Color.Blue;
            this.lblTenderSeg.Location = new System.Drawing.Point(34, 15);
            this.lblTenderSeg.Name = "lblTenderSeg";
            this.lblTenderSeg.Size = new System.Drawing.Size(25, 13);
            this.lblTenderSeg.TabIndex = 0;
            this.lblTenderSeg.Text = "Seg";
            // 
            // cmbTenderType
            // 
            this.cmbTenderType.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.cmbTenderType.FormattingEnabled = true;
            this.cmbTenderType.Location = new System.Drawing.Point(533, 11);
            this.cmbTenderType.Name = "cmbTenderType";
            this.cmbTenderType.Size = new System.Drawing.Size(121, 21);
            this.cmbTenderType.TabIndex = 5;
            // 
            // xtbTenderNoOfDays
            // 
            this.xtbTenderNoOfDays.Alignment = 0;
            this.xtbTenderNoOfDays.AllowDefaultDate = true;
            this.xtbTenderNoOfDays.AllowNegative = false;
            this.xtbTenderNoOfDays.AllowSpaces = true;
            this.xtbTenderNoOfDays.AllowSplChars = false;
            this.xtbTenderNoOfDays.Appearance = 0;
            this.xtbTenderNoOfDays.AssocCtl = "";
            this.xtbTenderNoOfDays.AutoCorrectDates = true;
            this.xtbTenderNoOfDays.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbTenderNoOfDays.BorderStyle1 = 1;
            this.xtbTenderNoOfDays.CaseType = xtb.xtb.eCaseType.Normal;
            this.xtbTenderNoOfDays.DataType = xtb.xtb.eDataType.Text;
            this.xtbTenderNoOfDays.DateMask = "dd/mm/yyyy";
            this.xtbTenderNoOfDays.DecimalPlaces = ((short)(0));
            this.xtbTenderNoOfDays.DefaultText = "";
            this.xtbTenderNoOfDays.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(221)))), ((int)(((byte)(221)))));
            this.xtbTenderNoOfDays.Editable = true;
            this.xtbTenderNoOfDays.FieldName = "";
            this.xtbTenderNoOfDays.ForeColor = System.Drawing.Color.Gray;
            this.xtbTenderNoOfDays.GotFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.xtbTenderNoOfDays.InlineLabel = "";
            this.xtbTenderNoOfDays.Location = new System.Drawing.Point(316, 38);
            this.xtbTenderNoOfDays.LockedColor = System.Drawing.Color.FromArgb(((int)(((byte)(190)))), ((int)(((byte)(222)))), ((int)(((byte)(223)))));
            this.xtbTenderNoOfDays.LockedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.xtbTenderNoOfDays.LostFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(240)))), ((int)(((byte)(255)))));
            this.xtbTenderNoOfDays.MaintainState = true;
            this.xtbTenderNoOfDays.MustFillColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbTenderNoOfDays.Name = "xtbTenderNoOfDays";
            this.xtbTenderNoOfDays.Persist = false;
            this.xtbTenderNoOfDays.RangeMax = 0D;
            this.xtbTenderNoOfDays.RangeMin = 0D;
            this.xtbTenderNoOfDays.Required = false;
            this.xtbTenderNoOfDays.SaveData = true;
            this.xtbTenderNoOfDays.Size = new System.Drawing.Size(77, 21);
            this.xtbTenderNoOfDays.TabIndex = 9;
            this.xtbTenderNoOfDays.TabOnReturnKey = true;
            this.xtbTenderNoOfDays.ValidData = true;
            this.xtbTenderNoOfDays.ValidKeys = "";
            this.xtbTenderNoOfDays.ValidKeysData = null;
            // 
            // lblTenderNoOfDays
            // 
            this.lblTenderNoOfDays.AutoSize = true;
            this.lblTenderNoOfDays.ForeColor = System.Drawing.Color.Blue;
            this.lblTenderNoOfDays.Location = new System.Drawing.Point(234, 42);
            this.lblTenderNoOfDays.Name = "lblTenderNoOfDays";
            this.lblTenderNoOfDays.Size = new System.Drawing.Size(60, 13);
            this.lblTenderNoOfDays.TabIndex = 8;
            this.lblTenderNoOfDays.Text = "No of Days";
            // 
            // xtbTenderMgnRatePerc
            // 
            this.xtbTenderMgnRatePerc.Alignment = 0;
            this.xtbTenderMgnRatePerc.AllowDefaultDate = true;
            this.xtbTenderMgnRatePerc.AllowNegative = false;
            this.xtbTenderMgnRatePerc.AllowSpaces = true;
            this.xtbTenderMgnRatePerc.AllowSplChars = false;
            this.xtbTenderMgnRatePerc.Appearance = 0;
            this.xtbTenderMgnRatePerc.AssocCtl = "";
            this.xtbTenderMgnRatePerc.AutoCorrectDates = true;
            this.xtbTenderMgnRatePerc.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbTenderMgnRatePerc.BorderStyle1 = 1;
            this.xtbTenderMgnRatePerc.CaseType = xtb.xtb.eCaseType.Normal;
            this.xtbTenderMgnRatePerc.DataType = xtb.xtb.eDataType.Text;
            this.xtbTenderMgnRatePerc.DateMask = "dd/mm/yyyy";
            this.xtbTenderMgnRatePerc.DecimalPlaces = ((short)(0));
            this.xtbTenderMgnRatePerc.DefaultText = "";
            this.xtbTenderMgnRatePerc.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(221)))), ((int)(((byte)(221)))));
            this.xtbTenderMgnRatePerc.Editable = true;
            this.xtbTenderMgnRatePerc.FieldName = "";
            this.xtbTenderMgnRatePerc.ForeColor = System.Drawing.Color.Gray;
            this.xtbTenderMgnRatePerc.GotFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.xtbTenderMgnRatePerc.InlineLabel = "";
            this.xtbTenderMgnRatePerc.Location = new System.Drawing.Point(122, 42);
            this.xtbTenderMgnRatePerc.LockedColor = System.Drawing.Color.FromArgb(((int)(((byte)(190)))), ((int)(((byte)(222)))), ((int)(((byte)(223)))));
            this.xtbTenderMgnRatePerc.LockedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.xtbTenderMgnRatePerc.LostFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(240)))), ((int)(((byte)(255)))));
            this.xtbTenderMgnRatePerc.MaintainState = true;
            this.xtbTenderMgnRatePerc.MustFillColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbTenderMgnRatePerc.Name = "xtbTenderMgnRatePerc";
            this.xtbTenderMgnRatePerc.Persist = false;
            this.xtbTenderMgnRatePerc.RangeMax = 0D;
            this.xtbTenderMgnRatePerc.RangeMin = 0D;
            this.xtbTenderMgnRatePerc.Required = false;
            this.xtbTenderMgnRatePerc.SaveData = true;
            this.xtbTenderMgnRatePerc.Size = new System.Drawing.Size(41, 21);
            this.xtbTenderMgnRatePerc.TabIndex = 7;
            this.xtbTenderMgnRatePerc.TabOnReturnKey = true;
            this.xtbTenderMgnRatePerc.ValidData = true;
            this.xtbTenderMgnRatePerc.ValidKeys = "";
            this.xtbTenderMgnRatePerc.ValidKeysData = null;
            // 
            // lblTenderMarginRate
            // 
            this.lblTenderMarginRate.AutoSize = true;
            this.lblTenderMarginRate.ForeColor = System.Drawing.Color.Blue;
            this.lblTenderMarginRate.Location = new System.Drawing.Point(40, 46);
            this.lblTenderMarginRate.Name = "lblTenderMarginRate";
            this.lblTenderMarginRate.Size = new System.Drawing.Size(79, 13);
            this.lblTenderMarginRate.TabIndex = 6;
            this.lblTenderMarginRate.Text = "Margin Rate %";
            // 
            // lblTenderType
            // 
            this.lblTenderType.AutoSize = true;
            this.lblTenderType.ForeColor = System.Drawing.Color.Blue;
            this.lblTenderType.Location = new System.Drawing.Point(494, 17);
            this.lblTenderType.Name = "lblTenderType";
            this.lblTenderType.Size = new System.Drawing.Size(31, 13);
            this.lblTenderType.TabIndex = 4;
            this.lblTenderType.Text = "Type";
            // 
            // xtbTenderSymbol
            // 
            this.xtbTenderSymbol.Alignment = 0;
            this.xtbTenderSymbol.AllowDefaultDate = true;
            this.xtbTenderSymbol.AllowNegative = false;
            this.xtbTenderSymbol.AllowSpaces = true;
            this.xtbTenderSymbol.AllowSplChars = false;
            this.xtbTenderSymbol.Appearance = 0;
            this.xtbTenderSymbol.AssocCtl = "";
            this.xtbTenderSymbol.AutoCorrectDates = true;
            this.xtbTenderSymbol.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbTenderSymbol.BorderStyle1 = 1;
            this.xtbTenderSymbol.CaseType = xtb.xtb.eCaseType.Normal;
            this.xtbTenderSymbol.DataType = xtb.xtb.eDataType.Text;
            this.xtbTenderSymbol.DateMask = "dd/mm/yyyy";
            this.xtbTenderSymbol.DecimalPlaces = ((short)(0));
            this.xtbTenderSymbol.DefaultText = "";
            this.xtbTenderSymbol.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(221)))), ((int)(((byte)(221)))));
            this.xtbTenderSymbol.Editable = true;
            this.xtbTenderSymbol.FieldName = "";
            this.xtbTenderSymbol.ForeColor = System.Drawing.Color.Gray;
            this.xtbTenderSymbol.GotFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.xtbTenderSymbol.InlineLabel = "";
            this.xtbTenderSymbol.Location = new System.Drawing.Point(271, 11);
            this.xtbTenderSymbol.LockedColor = System.Drawing.Color.FromArgb(((int)(((byte)(190)))), ((int)(((byte)(222)))), ((int)(((byte)(223)))));
            this.xtbTenderSymbol.LockedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.xtbTenderSymbol.LostFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(240)))), ((int)(((byte)(255)))));
            this.xtbTenderSymbol.MaintainState = true;
            this.xtbTenderSymbol.MustFillColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbTenderSymbol.Name = "xtbTenderSymbol";
            this.xtbTenderSymbol.Persist = false;
            this.xtbTenderSymbol.RangeMax = 0D;
            this.xtbTenderSymbol.RangeMin = 0D;
            this.xtbTenderSymbol.Required = false;
            this.xtbTenderSymbol.SaveData = true;
            this.xtbTenderSymbol.Size = new System.Drawing.Size(183, 21);
            this.xtbTenderSymbol.TabIndex = 3;
            this.xtbTenderSymbol.TabOnReturnKey = true;
            this.xtbTenderSymbol.ValidData = true;
            this.xtbTenderSymbol.ValidKeys = "";
            this.xtbTenderSymbol.ValidKeysData = null;
            // 
            // lblTenderSymbol
            // 
            this.lblTenderSymbol.AutoSize = true;
            this.lblTenderSymbol.ForeColor = System.Drawing.Color.Blue;
            this.lblTenderSymbol.Location = new System.Drawing.Point(207, 14);
            this.lblTenderSymbol.Name = "lblTenderSymbol";
            this.lblTenderSymbol.Size = new System.Drawing.Size(41, 13);
            this.lblTenderSymbol.TabIndex = 2;
            this.lblTenderSymbol.Text = "Symbol";
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.Location = new System.Drawing.Point(621, 7);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(66, 21);
            this.btnClose.TabIndex = 2;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // btnSave
            // 
            this.btnSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSave.Location = new System.Drawing.Point(549, 7);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(66, 21);
            this.btnSave.TabIndex = 1;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnBrowse
            // 
            this.btnBrowse.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnBrowse.Location = new System.Drawing.Point(477, 7);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(66, 21);
            this.btnBrowse.TabIndex = 0;
            this.btnBrowse.Text = "Browse";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // pnlMember
            // 
            this.pnlMember.Controls.Add(this.cmbExchMemberStatus);
            this.pnlMember.Controls.Add(this.lblExchMemberStatus);
            this.pnlMember.Controls.Add(this.cmbExchMemberSeg);
            this.pnlMember.Controls.Add(this.lblExchMemberName);
            this.pnlMember.Controls.Add(this.xtbExchMemberName);
            this.pnlMember.Controls.Add(this.lblExchMemberID);
            this.pnlMember.Controls.Add(this.xtbExchMemberID);
            this.pnlMember.Controls.Add(this.lblExchMemberSeg);
            this.pnlMember.Location = new System.Drawing.Point(2, 76);
            this.pnlMember.Name = "pnlMember";
            this.pnlMember.Size = new System.Drawing.Size(700, 70);
            this.pnlMember.TabIndex = 1;
            this.pnlMember.Visible = false;
            // 
            // cmbExchMemberStatus
            // 
            this.cmbExchMemberStatus.Location = new System.Drawing.Point(451, 38);
            this.cmbExchMemberStatus.Name = "cmbExchMemberStatus";
            this.cmbExchMemberStatus.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cmbExchMemberStatus.Size = new System.Drawing.Size(102, 20);
            this.cmbExchMemberStatus.TabIndex = 7;
            // 
            // lblExchMemberStatus
            // 
            this.lblExchMemberStatus.Location = new System.Drawing.Point(411, 41);
            this.lblExchMemberStatus.Name = "lblExchMemberStatus";
            this.lblExchMemberStatus.Size = new System.Drawing.Size(31, 13);
            this.lblExchMemberStatus.TabIndex = 6;
            this.lblExchMemberStatus.Text = "Status";
            // 
            // cmbExchMemberSeg
            // 
            this.cmbExchMemberSeg.Location = new System.Drawing.Point(451, 10);
            this.cmbExchMemberSeg.Name = "cmbExchMemberSeg";
            this.cmbExchMemberSeg.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cmbExchMemberSeg.Size = new System.Drawing.Size(112, 20);
            this.cmbExchMemberSeg.TabIndex = 3;
            // 
            // lblExchMemberName
            // 
            this.lblExchMemberName.AutoSize = true;
            this.lblExchMemberName.ForeColor = System.Drawing.Color.Blue;
            this.lblExchMemberName.Location = new System.Drawing.Point(11, 44);
            this.lblExchMemberName.Name = "lblExchMemberName";
            this.lblExchMemberName.Size = new System.Drawing.Size(38, 13);
            this.lblExchMemberName.TabIndex = 4;
            this.lblExchMemberName.Text = "Name:";
            // 
            // xtbExchMemberName
            // 
            this.xtbExchMemberName.Alignment = 0;
            this.xtbExchMemberName.AllowDefaultDate = true;
            this.xtbExchMemberName.AllowNegative = false;
            this.xtbExchMemberName.AllowSpaces = true;
            this.xtbExchMemberName.AllowSplChars = false;
            this.xtbExchMemberName.Appearance = 0;
            this.xtbExchMemberName.AssocCtl = "";
            this.xtbExchMemberName.AutoCorrectDates = true;
            this.xtbExchMemberName.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbExchMemberName.BorderStyle1 = 1;
            this.xtbExchMemberName.CaseType = xtb.xtb.eCaseType.Normal;
            this.xtbExchMemberName.DataType = xtb.xtb.eDataType.Text;
            this.xtbExchMemberName.DateMask = "dd/mm/yyyy";
            this.xtbExchMemberName.DecimalPlaces = ((short)(0));
            this.xtbExchMemberName.DefaultText = "";
            this.xtbExchMemberName.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(221)))), ((int)(((byte)(221)))));
            this.xtbExchMemberName.Editable = true;
            this.xtbExchMemberName.FieldName = "";
            this.xtbExchMemberName.ForeColor = System.Drawing.Color.Gray;
            this.xtbExchMemberName.GotFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.xtbExchMemberName.InlineLabel = "";
            this.xtbExchMemberName.Location = new System.Drawing.Point(93, 39);
            this.xtbExchMemberName.LockedColor = System.Drawing.Color.FromArgb(((int)(((byte)(190)))), ((int)(((byte)(222)))), ((int)(((byte)(223)))));
            this.xtbExchMemberName.LockedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.xtbExchMemberName.LostFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(240)))), ((int)(((byte)(255)))));
            this.xtbExchMemberName.MaintainState = true;
            this.xtbExchMemberName.MustFillColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbExchMemberName.Name = "xtbExchMemberName";
            this.xtbExchMemberName.Persist = false;
            this.xtbExchMemberName.RangeMax = 0D;
            this.xtbExchMemberName.RangeMin = 0D;
            this.xtbExchMemberName.Required = false;
            this.xtbExchMemberName.SaveData = true;
            this.xtbExchMemberName.Size = new System.Drawing.Size(274, 21);
            this.xtbExchMemberName.TabIndex = 5;
            this.xtbExchMemberName.TabOnReturnKey = true;
            this.xtbExchMemberName.ValidData = true;
            this.xtbExchMemberName.ValidKeys = "";
            this.xtbExchMemberName.ValidKeysData = null;
            // 
            // lblExchMemberID
            // 
            this.lblExchMemberID.AutoSize = true;
            this.lblExchMemberID.ForeColor = System.Drawing.Color.Blue;
            this.lblExchMemberID.Location = new System.Drawing.Point(11, 13);
            this.lblExchMemberID.Name = "lblExchMemberID";
            this.lblExchMemberID.Size = new System.Drawing.Size(59, 13);
            this.lblExchMemberID.TabIndex = 0;
            this.lblExchMemberID.Text = "Member ID";
            // 
            // xtbExchMemberID
            // 
            this.xtbExchMemberID.Alignment = 0;
            this.xtbExchMemberID.AllowDefaultDate = true;
            this.xtbExchMemberID.AllowNegative = false;
            this.xtbExchMemberID.AllowSpaces = true;
            this.xtbExchMemberID.AllowSplChars = false;
            this.xtbExchMemberID.Appearance = 0;
            this.xtbExchMemberID.AssocCtl = "";
            this.xtbExchMemberID.AutoCorrectDates = true;
            this.xtbExchMemberID.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbExchMemberID.BorderStyle1 = 1;
            this.xtbExchMemberID.CaseType = xtb.xtb.eCaseType.Normal;
            this.xtbExchMemberID.DataType = xtb.xtb.eDataType.Text;
            this.xtbExchMemberID.DateMask = "dd/mm/yyyy";
            this.xtbExchMemberID.DecimalPlaces = ((short)(0));
            this.xtbExchMemberID.DefaultText = "";
            this.xtbExchMemberID.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(221)))), ((int)(((byte)(221)))));
            this.xtbExchMemberID.Editable = true;
            this.xtbExchMemberID.FieldName = "";
            this.xtbExchMemberID.ForeColor = System.Drawing.Color.Gray;
            this.xtbExchMemberID.GotFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.xtbExchMemberID.InlineLabel = "";
            this.xtbExchMemberID.Location = new System.Drawing.Point(93, 9);
            this.xtbExchMemberID.LockedColor = System.Drawing.Color.FromArgb(((int)(((byte)(190)))), ((int)(((byte)(222)))), ((int)(((byte)(223)))));
            this.xtbExchMemberID.LockedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.xtbExchMemberID.LostFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(240)))), ((int)(((byte)(255)))));
            this.xtbExchMemberID.MaintainState = true;
            this.xtbExchMemberID.MustFillColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbExchMemberID.Name = "xtbExchMemberID";
            this.xtbExchMemberID.Persist = false;
            this.xtbExchMemberID.RangeMax = 0D;
            this.xtbExchMemberID.RangeMin = 0D;
            this.xtbExchMemberID.Required = false;
            this.xtbExchMemberID.SaveData = true;
            this.xtbExchMemberID.Size = new System.Drawing.Size(183, 21);
            this.xtbExchMemberID.TabIndex = 1;
            this.xtbExchMemberID.TabOnReturnKey = true;
            this.xtbExchMemberID.ValidData = true;
            this.xtbExchMemberID.ValidKeys = "";
            this.xtbExchMemberID.ValidKeysData = null;
            // 
            // lblExchMemberSeg
            // 
            this.lblExchMemberSeg.AutoSize = true;
            this.lblExchMemberSeg.ForeColor = System.Drawing.Color.Blue;
            this.lblExchMemberSeg.Location = new System.Drawing.Point(407, 13);
            this.lblExchMemberSeg.Name = "lblExchMemberSeg";
            this.lblExchMemberSeg.Size = new System.Drawing.Size(25, 13);
            this.lblExchMemberSeg.TabIndex = 2;
            this.lblExchMemberSeg.Text = "Seg";
            // 
            // pnlHoliday
            // 
            this.pnlHoliday.Controls.Add(this.deHolidateDate);
            this.pnlHoliday.Controls.Add(this.cboHolidayStatus);
            this.pnlHoliday.Controls.Add(this.lblHolidayStatus);
            this.pnlHoliday.Controls.Add(this.cmbHolidaySeg);
            this.pnlHoliday.Controls.Add(this.lblHolidayDate);
            this.pnlHoliday.Controls.Add(this.lblHolidayDesc);
            this.pnlHoliday.Controls.Add(this.xtbHolidayDesc);
            this.pnlHoliday.Controls.Add(this.lblHolidaySeg);
            this.pnlHoliday.Location = new System.Drawing.Point(4, 154);
            this.pnlHoliday.Name = "pnlHoliday";
            this.pnlHoliday.Size = new System.Drawing.Size(700, 100);
            this.pnlHoliday.TabIndex = 2;
            this.pnlHoliday.Visible = false;
            // 
            // deHolidateDate
            // 
            this.deHolidateDate.EditValue = null;
            this.deHolidateDate.Location = new System.Drawing.Point(280, 12);
            this.deHolidateDate.Name = "deHolidateDate";
            this.deHolidateDate.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.deHolidateDate.Properties.VistaTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.deHolidateDate.Size = new System.Drawing.Size(183, 20);
            this.deHolidateDate.TabIndex = 3;
            // 
            // cboHolidayStatus
            // 
            this.cboHolidayStatus.Location = new System.Drawing.Point(547, 13);
            this.cboHolidayStatus.Name = "cboHolidayStatus";
            this.cboHolidayStatus.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cboHolidayStatus.Size = new System.Drawing.Size(102, 20);
            this.cboHolidayStatus.TabIndex = 5;
            // 
            // lblHolidayStatus
            // 
            this.lblHolidayStatus.Location = new System.Drawing.Point(507, 16);
            this.lblHolidayStatus.Name = "lblHolidayStatus";
            this.lblHolidayStatus.Size = new System.Drawing.Size(31, 13);
            this.lblHolidayStatus.TabIndex = 4;
            this.lblHolidayStatus.Text = "Status";
            // 
            // cmbHolidaySeg
            // 
            this.cmbHolidaySeg.Location = new System.Drawing.Point(65, 13);
            this.cmbHolidaySeg.Name = "cmbHolidaySeg";
            this.cmbHolidaySeg.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cmbHolidaySeg.Size = new System.Drawing.Size(112, 20);
            this.cmbHolidaySeg.TabIndex = 1;
            // 
            // lblHolidayDate
            // 
            this.lblHolidayDate.AutoSize = true;
            this.lblHolidayDate.ForeColor = System.Drawing.Color.Blue;
            this.lblHolidayDate.Location = new System.Drawing.Point(236, 15);
            this.lblHolidayDate.Name = "lblHolidayDate";
            this.lblHolidayDate.Size = new System.Drawing.Size(34, 13);
            this.lblHolidayDate.TabIndex = 2;
            this.lblHolidayDate.Text = "Date:";
            // 
            // lblHolidayDesc
            // 
            this.lblHolidayDesc.AutoSize = true;
            this.lblHolidayDesc.ForeColor = System.Drawing.Color.Blue;
            this.lblHolidayDesc.Location = new System.Drawing.Point(23, 44);
            this.lblHolidayDesc.Name = "lblHolidayDesc";
            this.lblHolidayDesc.Size = new System.Drawing.Size(68, 13);
            this.lblHolidayDesc.TabIndex = 6;
            this.lblHolidayDesc.Text = "Holiday Desc";
            // 
            // xtbHolidayDesc
            // 
            this.xtbHolidayDesc.Alignment = 0;
            this.xtbHolidayDesc.AllowDefaultDate = true;
            this.xtbHolidayDesc.AllowNegative = false;
            this.xtbHolidayDesc.AllowSpaces = true;
            this.xtbHolidayDesc.AllowSplChars = false;
            this.xtbHolidayDesc.Appearance = 0;
            this.xtbHolidayDesc.AssocCtl = "";
            this.xtbHolidayDesc.AutoCorrectDates = true;
            this.xtbHolidayDesc.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbHolidayDesc.BorderStyle1 = 1;
            this.xtbHolidayDesc.CaseType = xtb.xtb.eCaseType.Normal;
            this.xtbHolidayDesc.DataType = xtb.xtb.eDataType.Text;
            this.xtbHolidayDesc.DateMask = "dd/mm/yyyy";
            this.xtbHolidayDesc.DecimalPlaces = ((short)(0));
            this.xtbHolidayDesc.DefaultText = "";
            this.xtbHolidayDesc.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(221)))), ((int)(((byte)(221)))));
            this.xtbHolidayDesc.Editable = true;
            this.xtbHolidayDesc.FieldName = "";
            this.xtbHolidayDesc.ForeColor = System.Drawing.Color.Gray;
            this.xtbHolidayDesc.GotFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.xtbHolidayDesc.InlineLabel = "";
            this.xtbHolidayDesc.Location = new System.Drawing.Point(105, 40);
            this.xtbHolidayDesc.LockedColor = System.Drawing.Color.FromArgb(((int)(((byte)(190)))), ((int)(((byte)(222)))), ((int)(((byte)(223)))));
            this.xtbHolidayDesc.LockedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.xtbHolidayDesc.LostFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(240)))), ((int)(((byte)(255)))));
            this.xtbHolidayDesc.MaintainState = true;
            this.xtbHolidayDesc.Multiline = true;
            this.xtbHolidayDesc.MustFillColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbHolidayDesc.Name = "xtbHolidayDesc";
            this.xtbHolidayDesc.Persist = false;
            this.xtbHolidayDesc.RangeMax = 0D;
            this.xtbHolidayDesc.RangeMin = 0D;
            this.xtbHolidayDesc.Required = false;
            this.xtbHolidayDesc.SaveData = true;
            this.xtbHolidayDesc.Size = new System.Drawing.Size(558, 52);
            this.xtbHolidayDesc.TabIndex = 7;
            this.xtbHolidayDesc.TabOnReturnKey = true;
            this.xtbHolidayDesc.ValidData = true;
            this.xtbHolidayDesc.ValidKeys = "";
            this.xtbHolidayDesc.ValidKeysData = null;
            // 
            // lblHolidaySeg
            // 
            this.lblHolidaySeg.AutoSize = true;
            this.lblHolidaySeg.ForeColor = System.Drawing.Color.Blue;
            this.lblHolidaySeg.Location = new System.Drawing.Point(21, 16);
            this.lblHolidaySeg.Name = "lblHolidaySeg";
            this.lblHolidaySeg.Size = new System.Drawing.Size(25, 13);
            this.lblHolidaySeg.TabIndex = 0;
            this.lblHolidaySeg.Text = "Seg";
            // 
            // pnlBtn
            // 
            this.pnlBtn.Controls.Add(this.btnClose);
            this.pnlBtn.Controls.Add(this.btnSave);
            this.pnlBtn.Controls.Add(this.btnBrowse);
            this.pnlBtn.Location = new System.Drawing.Point(4, 260);
            this.pnlBtn.Name = "pnlBtn";
            this.pnlBtn.Size = new System.Drawing.Size(701, 36);
            this.pnlBtn.TabIndex = 3;
            // 
            // frmMaster
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(708, 301);
            this.Controls.Add(this.pnlBtn);
            this.Controls.Add(this.pnlHoliday);
            this.Controls.Add(this.pnlMember);
            this.Controls.Add(this.pnlTender);
            this.Name = "frmMaster";
            this.Text = "Master";
            this.Load += new System.EventHandler(this.frmMaster_Load);
            this.pnlTender.ResumeLayout(false);
            this.pnlTender.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbTenderStatus.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbTenderSeg.Properties)).EndInit();
            this.pnlMember.ResumeLayout(false);
            this.pnlMember.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cmbExchMemberStatus.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbExchMemberSeg.Properties)).EndInit();
            this.pnlHoliday.ResumeLayout(false);
            this.pnlHoliday.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.deHolidateDate.Properties.VistaTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.deHolidateDate.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboHolidayStatus.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cmbHolidaySeg.Properties)).EndInit();
            this.pnlBtn.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlTender;
        internal System.Windows.Forms.Button btnClose;
        internal System.Windows.Forms.Button btnSave;
        internal System.Windows.Forms.Button btnBrowse;
        internal xtb.xtb xtbTenderNoOfDays;
        internal System.Windows.Forms.Label lblTenderNoOfDays;
        internal xtb.xtb xtbTenderMgnRatePerc;
        internal System.Windows.Forms.Label lblTenderMarginRate;
        internal System.Windows.Forms.Label lblTenderType;
        internal xtb.xtb xtbTenderSymbol;
        internal System.Windows.Forms.Label lblTenderSymbol;
        private System.Windows.Forms.ComboBox cmbTenderType;
        private System.Windows.Forms.Panel pnlMember;
        internal System.Windows.Forms.Label lblExchMemberID;
        internal xtb.xtb xtbExchMemberID;
        internal System.Windows.Forms.Label lblExchMemberSeg;
        internal System.Windows.Forms.Label lblExchMemberName;
        internal xtb.xtb xtbExchMemberName;
        internal DevExpress.XtraEditors.ComboBoxEdit cmbExchMemberSeg;
        internal DevExpress.XtraEditors.ComboBoxEdit cmbExchMemberStatus;
        internal DevExpress.XtraEditors.LabelControl lblExchMemberStatus;
        private System.Windows.Forms.Panel pnlHoliday;
        private DevExpress.XtraEditors.DateEdit deHolidateDate;
        internal DevExpress.XtraEditors.ComboBoxEdit cboHolidayStatus;
        internal DevExpress.XtraEditors.LabelControl lblHolidayStatus;
        internal DevExpress.XtraEditors.ComboBoxEdit cmbHolidaySeg;
        internal System.Windows.Forms.Label lblHolidayDate;
        internal System.Windows.Forms.Label lblHolidayDesc;
        internal xtb.xtb xtbHolidayDesc;
        internal System.Windows.Forms.Label lblHolidaySeg;
        private System.Windows.Forms.Panel pnlBtn;
        internal DevExpress.XtraEditors.ComboBoxEdit cmbTenderSeg;
        internal System.Windows.Forms.Label lblTenderSeg;
        internal DevExpress.XtraEditors.ComboBoxEdit cmbTenderStatus;
        internal DevExpress.XtraEditors.LabelControl lblTenderStatus;
    }
}
