using System;
namespace xHawkeyeClientUtil
{
	public partial class frmClientMaster : DevExpress.XtraEditors.XtraForm
	{
		private delegate void dg_PopulateData(System.Data.DataTable dt);
		private delegate void dg_PopulateDataSPAN(System.Data.DataTable dt);
		private delegate void dg_PopulateDataExposure(System.Data.DataTable dt);
		private delegate void dg_PopulateDataMTM(System.Data.DataTable dt);
		private delegate void dg_PopulateDataPositionLimit(System.Data.DataTable dt);
		private delegate void dg_PopulateDataCMTMLink(System.Data.DataTable dt);
		private delegate void dg_ShowErrMsg(string sErrMsg);
		private DgDataClientReq m_DataReq;
		/// <summary>
		/// OnMasterData Request
		/// </summary>
		public event DgDataClientReq DataReq
		{
			add
			{
				DgDataClientReq DataReqEvent = m_DataReq;
				DgDataClientReq DataReqEvent_Static;
				do
				{
					DataReqEvent_Static = DataReqEvent;
					DataReqEvent = System.Threading.Interlocked.CompareExchange<DgDataClientReq>(ref m_DataReq, (DgDataClientReq)System.Delegate.Combine(DataReqEvent_Static, value), DataReqEvent);
				} while (DataReqEvent != DataReqEvent_Static);
			}

			remove
			{
				DgDataClientReq DataReqEvent = m_DataReq;
				DgDataClientReq DataReqEvent_Static;
				do
				{
					DataReqEvent_Static = DataReqEvent;
					DataReqEvent = System.Threading.Interlocked.CompareExchange<DgDataClientReq>(ref m_DataReq, (DgDataClientReq)System.Delegate.Remove(DataReqEvent_Static, value), DataReqEvent);
				} while (DataReqEvent != DataReqEvent_Static);
			}
		}
		private DgDataClientSave m_DataSave;
		/// <summary>
		/// OnMasterData Save
		/// </summary>
		public event DgDataClientSave DataSave
		{
			add
			{
				DgDataClientSave DataSaveEvent = m_DataSave;
				DgDataClientSave DataSaveEvent_Static;
				do
				{
					DataSaveEvent_Static = DataSaveEvent;
					DataSaveEvent = System.Threading.Interlocked.CompareExchange<DgDataClientSave>(ref m_DataSave, (DgDataClientSave)System.Delegate.Combine(DataSaveEvent_Static, value), DataSaveEvent);
				} while (DataSaveEvent != DataSaveEvent_Static);
			}

			remove
			{
				DgDataClientSave DataSaveEvent = m_DataSave;
				DgDataClientSave DataSaveEvent_Static;
				do
				{
					DataSaveEvent_Static = DataSaveEvent;
					DataSaveEvent = System.Threading.Interlocked.CompareExchange<DgDataClientSave>(ref m_DataSave, (DgDataClientSave)System.Delegate.Remove(DataSaveEvent_Static, value), DataSaveEvent);
				} while (DataSaveEvent != DataSaveEvent_Static);
			}
		}
		private frmMasterData m_ofrmBrowse;
		public short Seg
		{
			get
			{
				return m_Seg;
			}
			set
			{
				m_Seg = value;
			}
		}
		private xHawkEyeStructures.mdlStructures.ClientMasterRequest stReq;
		private System.Data.DataTable dtSPAN = new System.Data.DataTable();
		private System.Data.DataTable dtExposure = new System.Data.DataTable();
		private System.Data.DataTable dtMTM = new System.Data.DataTable();
		private System.Data.DataTable dtPositionLimit = new System.Data.DataTable();
		private System.Data.DataTable dtCMTMLink = new System.Data.DataTable();
		private frmCMTMLink m_ofrmCMTMLink;
		private frmAdvClientMaster m_ofrmAdvClientMaster;
		private xHawkEyeStructures.mdlStructures.AdvClientMasterRequest oAdvClientMasterRequest = new xHawkEyeStructures.mdlStructures.AdvClientMasterRequest();
		private xHawkEyeStructures.mdlCommon.GlobalVars m_gblvar;
		public xHawkEyeStructures.mdlCommon.GlobalVars gblvar
		{
			get
			{
				return m_gblvar;
			}
			set
			{
				m_gblvar = value;
			}
		}
		private short m_Seg = 0;

		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.cmbExchName = new DevExpress.XtraEditors.ComboBoxEdit();
			this.btnAdvSettings = new DevExpress.XtraEditors.SimpleButton();
			this.LabelControl4 = new DevExpress.XtraEditors.LabelControl();
			this.GroupControl3 = new DevExpress.XtraEditors.GroupControl();
			this.txtMobileNo = new DevExpress.XtraEditors.TextEdit();
			this.lblMobileNo = new DevExpress.XtraEditors.LabelControl();
			this.txtPhnNo = new DevExpress.XtraEditors.TextEdit();
			this.lblPhoneNo = new DevExpress.XtraEditors.LabelControl();
			this.txtEmailId = new DevExpress.XtraEditors.TextEdit();
			this.lblEmailId = new DevExpress.XtraEditors.LabelControl();
			this.txtAdd4 = new DevExpress.XtraEditors.TextEdit();
			this.txtAdd3 = new DevExpress.XtraEditors.TextEdit();
			this.txtAdd2 = new DevExpress.XtraEditors.TextEdit();
			this.txtAdd1 = new DevExpress.XtraEditors.TextEdit();
			this.LabelControl8 = new DevExpress.XtraEditors.LabelControl();
			this.LabelControl7 = new DevExpress.XtraEditors.LabelControl();
			this.LabelControl6 = new DevExpress.XtraEditors.LabelControl();
			this.LabelControl5 = new DevExpress.XtraEditors.LabelControl();
			this.cmbClientType = new DevExpress.XtraEditors.ComboBoxEdit();
			this.btnClose = new DevExpress.XtraEditors.SimpleButton();
			this.txtCPCode = new DevExpress.XtraEditors.TextEdit();
			this.GroupControl1 = new DevExpress.XtraEditors.GroupControl();
			this.cmbStatus = new DevExpress.XtraEditors.ComboBoxEdit();
			this.labelControl9 = new DevExpress.XtraEditors.LabelControl();
			this.cmbCLPosnCat = new DevExpress.XtraEditors.ComboBoxEdit();
			this.lblClientCd = new DevExpress.XtraEditors.LabelControl();
			this.lblCLPosnCat = new DevExpress.XtraEditors.LabelControl();
			this.txtCurrCd = new DevExpress.XtraEditors.TextEdit();
			this.lblRegionCode = new DevExpress.XtraEditors.LabelControl();
			this.txtClientCd = new DevExpress.XtraEditors.TextEdit();
			this.lblCurrCd = new DevExpress.XtraEditors.LabelControl();
			this.txtRegionCode = new DevExpress.XtraEditors.TextEdit();
			this.txtBranchCd = new DevExpress.XtraEditors.TextEdit();
			this.lblFamilyCode = new DevExpress.XtraEditors.LabelControl();
			this.lblBranchCd = new DevExpress.XtraEditors.LabelControl();
			this.txtFamilyCode = new DevExpress.XtraEditors.TextEdit();
			this.txtClientName = new DevExpress.XtraEditors.TextEdit();
			this.lblClientName = new DevExpress.XtraEditors.LabelControl();
			this.btnSave = new DevExpress.XtraEditors.SimpleButton();
			this.GroupControl2 = new DevExpress.XtraEditors.GroupControl();
			this.btnCMTMLink = new DevExpress.XtraEditors.SimpleButton();
			this.cboLimitType = new DevExpress.XtraEditors.ComboBoxEdit();
			this.lblLimitType = new DevExpress.XtraEditors.LabelControl();
			this.LabelControl3 = new DevExpress.XtraEditors.LabelControl();
			this.txtTradingCode = new DevExpress.XtraEditors.TextEdit();
			this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
			this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
			this.btnBrowse = new DevExpress.XtraEditors.SimpleButton();
			((System.ComponentModel.ISupportInitialize)(this.cmbExchName.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.GroupControl3)).BeginInit();
			this.GroupControl3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtMobileNo.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtPhnNo.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtEmailId.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd4.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd3.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd2.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd1.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.cmbClientType.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtCPCode.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.GroupControl1)).BeginInit();
			this.GroupControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.cmbStatus.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.cmbCLPosnCat.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtCurrCd.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtClientCd.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtRegionCode.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtBranchCd.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtFamilyCode.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtClientName.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.GroupControl2)).BeginInit();
			this.GroupControl2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.cboLimitType.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTradingCode.Properties)).BeginInit();
			this.SuspendLayout();
			// 
			// cmbExchName
			// 
			this.cmbExchName.Location = new System.Drawing.Point(117, 26);
			this.cmbExchName.Name = "cmbExchName";
			this.cmbExchName.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.cmbExchName.Size = new System.Drawing.Size(112, 20);
			this.cmbExchName.TabIndex = 16;
			// 
			// btnAdvSettings
			// 
			this.btnAdvSettings.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
			this.btnAdvSettings.Appearance.Options.UseFont = true;
			this.btnAdvSettings.Location = new System.Drawing.Point(534, 83);
			this.btnAdvSettings.Name = "btnAdvSettings";
			this.btnAdvSettings.Size = new System.Drawing.Size(106, 23);
			this.btnAdvSettings.TabIndex = 24;
			this.btnAdvSettings.Text = "Advance Settings";
			this.btnAdvSettings.Click += new System.EventHandler(this.btnAdvSettings_Click);
			// 
			// LabelControl4
			// 
			this.LabelControl4.Location = new System.Drawing.Point(316, 57);
			this.LabelControl4.Name = "LabelControl4";
			this.LabelControl4.Size = new System.Drawing.Size(54, 13);
			this.LabelControl4.TabIndex = 21;
			this.LabelControl4.Text = "Client Type";
			// 
			// GroupControl3
			// 
			this.GroupControl3.Controls.Add(this.txtMobileNo);
			this.GroupControl3.Controls.Add(this.lblMobileNo);
			this.GroupControl3.Controls.Add(this.txtPhnNo);
			this.GroupControl3.Controls.Add(this.lblPhoneNo);
			this.GroupControl3.Controls.Add(this.txtEmailId);
			this.GroupControl3.Controls.Add(this.lblEmailId);
			this.GroupControl3.Controls.Add(this.txtAdd4);
			this.GroupControl3.Controls.Add(this.txtAdd3);
			this.GroupControl3.Controls.Add(this.txtAdd2);
			this.GroupControl3.Controls.Add(this.txtAdd1);
			this.GroupControl3.Controls.Add(this.LabelControl8);
			this.GroupControl3.Controls.Add(this.LabelControl7);
			this.GroupControl3.Controls.Add(this.LabelControl6);
			this.GroupControl3.Controls.Add(this.LabelControl5);
			this.GroupControl3.Location = new System.Drawing.Point(3, 240);
			this.GroupControl3.Name = "GroupControl3";
			this.GroupControl3.Size = new System.Drawing.Size(645, 132);
			this.GroupControl3.TabIndex = 9;
			this.GroupControl3.Text = "CLIENT ADDRESS DETAILS";
			// 
			// txtMobileNo
			// 
			this.txtMobileNo.Location = new System.Drawing.Point(436, 79);
			this.txtMobileNo.Name = "txtMobileNo";
			this.txtMobileNo.Properties.MaxLength = 10;
			this.txtMobileNo.Size = new System.Drawing.Size(112, 20);
			this.txtMobileNo.TabIndex = 38;
			// 
			// lblMobileNo
			// 
			this.lblMobileNo.Location = new System.Drawing.Point(365, 81);
			this.lblMobileNo.Name = "lblMobileNo";
			this.lblMobileNo.Size = new System.Drawing.Size(53, 13);
			this.lblMobileNo.TabIndex = 37;
			this.lblMobileNo.Text = "Mobile No :";
			// 
			// txtPhnNo
			// 
			this.txtPhnNo.Location = new System.Drawing.Point(436, 25);
			this.txtPhnNo.Name = "txtPhnNo";
			this.txtPhnNo.Properties.MaxLength = 15;
			this.txtPhnNo.Size = new System.Drawing.Size(112, 20);
			this.txtPhnNo.TabIndex = 34;
			// 
			// lblPhoneNo
			// 
			this.lblPhoneNo.Location = new System.Drawing.Point(365, 29);
			this.lblPhoneNo.Name = "lblPhoneNo";
			this.lblPhoneNo.Size = new System.Drawing.Size(53, 13);
			this.lblPhoneNo.TabIndex = 33;
			this.lblPhoneNo.Text = "Phone No :";
			// 
			// txtEmailId
			// 
			this.txtEmailId.Location = new System.Drawing.Point(436, 53);
			this.txtEmailId.Name = "txtEmailId";
			this.txtEmailId.Size = new System.Drawing.Size(200, 20);
			this.txtEmailId.TabIndex = 36;
			// 
			// lblEmailId
			// 
			this.lblEmailId.Location = new System.Drawing.Point(365, 55);
			this.lblEmailId.Name = "lblEmailId";
			this.lblEmailId.Size = new System.Drawing.Size(45, 13);
			this.lblEmailId.TabIndex = 35;
			this.lblEmailId.Text = "Email ID :";
			// 
			// txtAdd4
			// 
			this.txtAdd4.Location = new System.Drawing.Point(96, 105);
			this.txtAdd4.Name = "txtAdd4";
			this.txtAdd4.Size = new System.Drawing.Size(247, 20);
			this.txtAdd4.TabIndex = 32;
			// 
			// txtAdd3
			// 
			this.txtAdd3.Location = new System.Drawing.Point(96, 79);
			this.txtAdd3.Name = "txtAdd3";
			this.txtAdd3.Size = new System.Drawing.Size(247, 20);
			this.txtAdd3.TabIndex = 30;
			// 
			// txtAdd2
			// 
			this.txtAdd2.Location = new System.Drawing.Point(96, 53);
			this.txtAdd2.Name = "txtAdd2";
			this.txtAdd2.Size = new System.Drawing.Size(247, 20);
			this.txtAdd2.TabIndex = 28;
			// 
			// txtAdd1
			// 
			this.txtAdd1.Location = new System.Drawing.Point(96, 26);
			this.txtAdd1.Name = "txtAdd1";
			this.txtAdd1.Size = new System.Drawing.Size(247, 20);
			this.txtAdd1.TabIndex = 26;
			// 
			// LabelControl8
			// 
			this.LabelControl8.Location = new System.Drawing.Point(12, 105);
			this.LabelControl8.Name = "LabelControl8";
			this.LabelControl8.Size = new System.Drawing.Size(77, 13);
			this.LabelControl8.TabIndex = 31;
			this.LabelControl8.Text = "Address Line 4 :";
			// 
			// LabelControl7
			// 
			this.LabelControl7.Location = new System.Drawing.Point(12, 80);
			this.LabelControl7.Name = "LabelControl7";
			this.LabelControl7.Size = new System.Drawing.Size(77, 13);
			this.LabelControl7.TabIndex = 29;
			this.LabelControl7.Text = "Address Line 3 :";
			// 
			// LabelControl6
			// 
			this.LabelControl6.Location = new System.Drawing.Point(12, 55);
			this.LabelControl6.Name = "LabelControl6";
			this.LabelControl6.Size = new System.Drawing.Size(77, 13);
			this.LabelControl6.TabIndex = 27;
			this.LabelControl6.Text = "Address Line 2 :";
			// 
			// LabelControl5
			// 
			this.LabelControl5.Location = new System.Drawing.Point(12, 30);
			this.LabelControl5.Name = "LabelControl5";
			this.LabelControl5.Size = new System.Drawing.Size(77, 13);
			this.LabelControl5.TabIndex = 25;
			this.LabelControl5.Text = "Address Line 1 :";
			// 
			// cmbClientType
			// 
			this.cmbClientType.Location = new System.Drawing.Point(421, 54);
			this.cmbClientType.Name = "cmbClientType";
			this.cmbClientType.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.cmbClientType.Properties.Items.AddRange(new object[] {
				"CP",
				"TM"});
			this.cmbClientType.Size = new System.Drawing.Size(112, 20);
			this.cmbClientType.TabIndex = 22;
			this.cmbClientType.SelectedIndexChanged += new System.EventHandler(this.cmbClientType_SelectedIndexChanged);
			// 
			// btnClose
			// 
			this.btnClose.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
			this.btnClose.Appearance.Options.UseFont = true;
			this.btnClose.Location = new System.Drawing.Point(590, 379);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(58, 23);
			this.btnClose.TabIndex = 40;
			this.btnClose.Text = "Close";
			this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
			// 
			// txtCPCode
			// 
			this.txtCPCode.Location = new System.Drawing.Point(117, 54);
			this.txtCPCode.Name = "txtCPCode";
			this.txtCPCode.Properties.MaxLength = 15;
			this.txtCPCode.Size = new System.Drawing.Size(112, 20);
			this.txtCPCode.TabIndex = 20;
			// 
			// GroupControl1
			// 
			this.GroupControl1.Appearance.BackColor = System.Drawing.Color.Azure;
			this.GroupControl1.Appearance.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold);
			this.GroupControl1.Appearance.Options.UseBackColor = true;
			this.GroupControl1.Appearance.Options.UseFont = true;
			this.GroupControl1.Controls.Add(this.cmbStatus);
			this.GroupControl1.Controls.Add(this.labelControl9);
			this.GroupControl1.Controls.Add(this.cmbCLPosnCat);
			this.GroupControl1.Controls.Add(this.lblClientCd);
			this.GroupControl1.Controls.Add(this.lblCLPosnCat);
			this.GroupControl1.Controls.Add(this.txtCurrCd);
			this.GroupControl1.Controls.Add(this.lblRegionCode);
			this.GroupControl1.Controls.Add(this.txtClientCd);
			this.GroupControl1.Controls.Add(this.lblCurrCd);
			this.GroupControl1.Controls.Add(this.txtRegionCode);
			this.GroupControl1.Controls.Add(this.txtBranchCd);
			this.GroupControl1.Controls.Add(this.lblFamilyCode);
			this.GroupControl1.Controls.Add(this.lblBranchCd);
			this.GroupControl1.Controls.Add(this.txtFamilyCode);
			this.GroupControl1.Controls.Add(this.txtClientName);
			this.GroupControl1.Controls.Add(this.lblClientName);
			this.GroupControl1.Location = new System.Drawing.Point(3, 3);
			this.GroupControl1.Name = "GroupControl1";
			this.GroupControl1.Size = new System.Drawing.Size(645, 117);
			this.GroupControl1.TabIndex = 7;
			this.GroupControl1.Text = "CLIENT BASIC DETAILS";
			// 
			// cmbStatus
			// 
			this.cmbStatus.Location = new System.Drawing.Point(534, 55);
			this.cmbStatus.Name = "cmbStatus";
			this.cmbStatus.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.cmbStatus.Size = new System.Drawing.Size(102, 20);
			this.cmbStatus.TabIndex = 24;
			// 
			// labelControl9
			// 
			this.labelControl9.Location = new System.Drawing.Point(419, 58);
			this.labelControl9.Name = "labelControl9";
			this.labelControl9.Size = new System.Drawing.Size(31, 13);
			this.labelControl9.TabIndex = 23;
			this.labelControl9.Text = "Status";
			// 
			// cmbCLPosnCat
			// 
			this.cmbCLPosnCat.Location = new System.Drawing.Point(534, 31);
			this.cmbCLPosnCat.Name = "cmbCLPosnCat";
			this.cmbCLPosnCat.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.cmbCLPosnCat.Properties.Items.AddRange(new object[] {
				"FPI-1",
				"FPI-2",
				"FPI-3",
				"Others",
				"DII",
				"MF",
				"TM"});
			this.cmbCLPosnCat.Size = new System.Drawing.Size(100, 20);
			this.cmbCLPosnCat.TabIndex = 6;
			// 
			// lblClientCd
			// 
			this.lblClientCd.Location = new System.Drawing.Point(12, 32);
			this.lblClientCd.Name = "lblClientCd";
			this.lblClientCd.Size = new System.Drawing.Size(55, 13);
			this.lblClientCd.TabIndex = 1;
			this.lblClientCd.Text = "Client Code";
			// 
			// lblCLPosnCat
			// 
			this.lblCLPosnCat.Location = new System.Drawing.Point(412, 34);
			this.lblCLPosnCat.Name = "lblCLPosnCat";
			this.lblCLPosnCat.Size = new System.Drawing.Size(101, 13);
			this.lblCLPosnCat.TabIndex = 5;
			this.lblCLPosnCat.Text = "Client Posn Category";
			// 
			// txtCurrCd
			// 
			this.txtCurrCd.Location = new System.Drawing.Point(279, 81);
			this.txtCurrCd.Name = "txtCurrCd";
			this.txtCurrCd.Size = new System.Drawing.Size(112, 20);
			this.txtCurrCd.TabIndex = 14;
			// 
			// lblRegionCode
			// 
			this.lblRegionCode.Location = new System.Drawing.Point(12, 58);
			this.lblRegionCode.Name = "lblRegionCode";
			this.lblRegionCode.Size = new System.Drawing.Size(61, 13);
			this.lblRegionCode.TabIndex = 7;
			this.lblRegionCode.Text = "Region Code";
			// 
			// txtClientCd
			// 
			this.txtClientCd.Location = new System.Drawing.Point(83, 29);
			this.txtClientCd.Name = "txtClientCd";
			this.txtClientCd.Properties.MaxLength = 15;
			this.txtClientCd.Size = new System.Drawing.Size(112, 20);
			this.txtClientCd.TabIndex = 2;
			this.txtClientCd.EditValueChanged += new System.EventHandler(this.txtClientCd_EditValueChanged);
			this.txtClientCd.Leave += new System.EventHandler(this.txtClientCd_Leave);
			// 
			// lblCurrCd
			// 
			this.lblCurrCd.Location = new System.Drawing.Point(201, 84);
			this.lblCurrCd.Name = "lblCurrCd";
			this.lblCurrCd.Size = new System.Drawing.Size(72, 13);
			this.lblCurrCd.TabIndex = 13;
			this.lblCurrCd.Text = "Currency Code";
			// 
			// txtRegionCode
			// 
			this.txtRegionCode.Location = new System.Drawing.Point(83, 55);
			this.txtRegionCode.Name = "txtRegionCode";
			this.txtRegionCode.Properties.MaxLength = 5;
			this.txtRegionCode.Size = new System.Drawing.Size(112, 20);
			this.txtRegionCode.TabIndex = 8;
			// 
			// txtBranchCd
			// 
			this.txtBranchCd.Location = new System.Drawing.Point(279, 55);
			this.txtBranchCd.Name = "txtBranchCd";
			this.txtBranchCd.Size = new System.Drawing.Size(112, 20);
			this.txtBranchCd.TabIndex = 10;
			// 
			// lblFamilyCode
			// 
			this.lblFamilyCode.Location = new System.Drawing.Point(12, 84);
			this.lblFamilyCode.Name = "lblFamilyCode";
			this.lblFamilyCode.Size = new System.Drawing.Size(58, 13);
			this.lblFamilyCode.TabIndex = 11;
			this.lblFamilyCode.Text = "Family Code";
			// 
			// lblBranchCd
			// 
			this.lblBranchCd.Location = new System.Drawing.Point(201, 58);
			this.lblBranchCd.Name = "lblBranchCd";
			this.lblBranchCd.Size = new System.Drawing.Size(61, 13);
			this.lblBranchCd.TabIndex = 9;
			this.lblBranchCd.Text = "Branch Code";
			// 
			// txtFamilyCode
			// 
			this.txtFamilyCode.Location = new System.Drawing.Point(83, 81);
			this.txtFamilyCode.Name = "txtFamilyCode";
			this.txtFamilyCode.Properties.MaxLength = 10;
			this.txtFamilyCode.Size = new System.Drawing.Size(112, 20);
			this.txtFamilyCode.TabIndex = 12;
			// 
			// txtClientName
			// 
			this.txtClientName.Location = new System.Drawing.Point(279, 29);
			this.txtClientName.Name = "txtClientName";
			this.txtClientName.Properties.MaxLength = 100;
			this.txtClientName.Size = new System.Drawing.Size(112, 20);
			this.txtClientName.TabIndex = 4;
			// 
			// lblClientName
			// 
			this.lblClientName.Location = new System.Drawing.Point(201, 32);
			this.lblClientName.Name = "lblClientName";
			this.lblClientName.Size = new System.Drawing.Size(57, 13);
			this.lblClientName.TabIndex = 3;
			this.lblClientName.Text = "Client Name";
			// 
			// btnSave
			// 
			this.btnSave.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
			this.btnSave.Appearance.Options.UseFont = true;
			this.btnSave.Location = new System.Drawing.Point(522, 378);
			this.btnSave.Name = "btnSave";
			this.btnSave.Size = new System.Drawing.Size(58, 23);
			this.btnSave.TabIndex = 39;
			this.btnSave.Text = "Save";
			this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
			// 
			// GroupControl2
			// 
			this.GroupControl2.Appearance.BackColor = System.Drawing.Color.Azure;
			this.GroupControl2.Appearance.Options.UseBackColor = true;
			this.GroupControl2.Controls.Add(this.btnCMTMLink);
			this.GroupControl2.Controls.Add(this.cmbExchName);
			this.GroupControl2.Controls.Add(this.btnAdvSettings);
			this.GroupControl2.Controls.Add(this.cboLimitType);
			this.GroupControl2.Controls.Add(this.lblLimitType);
			this.GroupControl2.Controls.Add(this.cmbClientType);
			this.GroupControl2.Controls.Add(this.LabelControl4);
			this.GroupControl2.Controls.Add(this.txtCPCode);
			this.GroupControl2.Controls.Add(this.LabelControl3);
			this.GroupControl2.Controls.Add(this.txtTradingCode);
			this.GroupControl2.Controls.Add(this.LabelControl2);
			this.GroupControl2.Controls.Add(this.LabelControl1);
			this.GroupControl2.Location = new System.Drawing.Point(3, 124);
			this.GroupControl2.Name = "GroupControl2";
			this.GroupControl2.Size = new System.Drawing.Size(645, 111);
			this.GroupControl2.TabIndex = 8;
			this.GroupControl2.Text = "CLIENT EXCHANGE ACCOUNT DETAILS";
			// 
			// btnCMTMLink
			// 
			this.btnCMTMLink.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
			this.btnCMTMLink.Appearance.Options.UseFont = true;
			this.btnCMTMLink.Location = new System.Drawing.Point(427, 83);
			this.btnCMTMLink.Name = "btnCMTMLink";
			this.btnCMTMLink.Size = new System.Drawing.Size(106, 23);
			this.btnCMTMLink.TabIndex = 23;
			this.btnCMTMLink.Text = "CP/TM Link";
			this.btnCMTMLink.Visible = false;
			this.btnCMTMLink.Click += new System.EventHandler(this.btnCMTMLink_Click);
			// 
			// cboLimitType
			// 
			this.cboLimitType.Location = new System.Drawing.Point(115, 80);
			this.cboLimitType.Name = "cboLimitType";
			this.cboLimitType.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
				new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.cboLimitType.Properties.Items.AddRange(new object[] {
				"CL",
				"TM"});
			this.cboLimitType.Size = new System.Drawing.Size(112, 20);
			this.cboLimitType.TabIndex = 22;
			this.cboLimitType.Visible = false;
			this.cboLimitType.SelectedIndexChanged += new System.EventHandler(this.cmbClientType_SelectedIndexChanged);
			// 
			// lblLimitType
			// 
			this.lblLimitType.Location = new System.Drawing.Point(10, 83);
			this.lblLimitType.Name = "lblLimitType";
			this.lblLimitType.Size = new System.Drawing.Size(48, 13);
			this.lblLimitType.TabIndex = 21;
			this.lblLimitType.Text = "Limit Type";
			this.lblLimitType.Visible = false;
			// 
			// LabelControl3
			// 
			this.LabelControl3.Location = new System.Drawing.Point(12, 57);
			this.LabelControl3.Name = "LabelControl3";
			this.LabelControl3.Size = new System.Drawing.Size(41, 13);
			this.LabelControl3.TabIndex = 19;
			this.LabelControl3.Text = "CP Code";
			// 
			// txtTradingCode
			// 
			this.txtTradingCode.Location = new System.Drawing.Point(421, 28);
			this.txtTradingCode.Name = "txtTradingCode";
			this.txtTradingCode.Properties.MaxLength = 15;
			this.txtTradingCode.Size = new System.Drawing.Size(112, 20);
			this.txtTradingCode.TabIndex = 18;
			// 
			// LabelControl2
			// 
			this.LabelControl2.Location = new System.Drawing.Point(316, 31);
			this.LabelControl2.Name = "LabelControl2";
			this.LabelControl2.Size = new System.Drawing.Size(64, 13);
			this.LabelControl2.TabIndex = 17;
			this.LabelControl2.Text = "Trading Code";
			// 
			// LabelControl1
			// 
			this.LabelControl1.Location = new System.Drawing.Point(12, 31);
			this.LabelControl1.Name = "LabelControl1";
			this.LabelControl1.Size = new System.Drawing.Size(77, 13);
			this.LabelControl1.TabIndex = 15;
			this.LabelControl1.Text = "Exchange Name";
			// 
			// btnBrowse
			// 
			this.btnBrowse.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
			this.btnBrowse.Appearance.Options.UseFont = true;
			this.btnBrowse.Location = new System.Drawing.Point(458, 378);
			this.btnBrowse.Name = "btnBrowse";
			this.btnBrowse.Size = new System.Drawing.Size(58, 23);
			this.btnBrowse.TabIndex = 10;
			this.btnBrowse.Text = "Browse";
			this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
			// 
			// frmClientMaster
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(651, 406);
			this.Controls.Add(this.GroupControl3);
			this.Controls.Add(this.btnClose);
			this.Controls.Add(this.GroupControl1);
			this.Controls.Add(this.btnBrowse);
			this.Controls.Add(this.btnSave);
			this.Controls.Add(this.GroupControl2);
			this.Name = "frmClientMaster";
			this.Text = "Client Master";
			this.Load += new System.EventHandler(this.frmClientMaster_Load);
			((System.ComponentModel.ISupportInitialize)(this.cmbExchName.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.GroupControl3)).EndInit();
			this.GroupControl3.ResumeLayout(false);
			this.GroupControl3.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.txtMobileNo.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtPhnNo.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtEmailId.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd4.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd3.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd2.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtAdd1.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cmbClientType.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtCPCode.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.GroupControl1)).EndInit();
			this.GroupControl1.ResumeLayout(false);
			this.GroupControl1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.cmbStatus.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.cmbCLPosnCat.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtCurrCd.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtClientCd.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtRegionCode.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtBranchCd.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtFamilyCode.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtClientName.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.GroupControl2)).EndInit();
			this.GroupControl2.ResumeLayout(false);
			this.GroupControl2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.cboLimitType.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.txtTradingCode.Properties)).EndInit();
			this.ResumeLayout(false);
		}

		internal DevExpress.XtraEditors.ComboBoxEdit cmbExchName;
		internal DevExpress.XtraEditors.SimpleButton btnAdvSettings;
		internal DevExpress.XtraEditors.LabelControl LabelControl4;
		internal DevExpress.XtraEditors.GroupControl GroupControl3;
		internal DevExpress.XtraEditors.TextEdit txtMobileNo;
		internal DevExpress.XtraEditors.LabelControl lblMobileNo;
		internal DevExpress.XtraEditors.TextEdit txtPhnNo;
		internal DevExpress.XtraEditors.LabelControl lblPhoneNo;
		internal DevExpress.XtraEditors.TextEdit txtEmailId;
		internal DevExpress.XtraEditors.LabelControl lblEmailId;
		internal DevExpress.XtraEditors.TextEdit txtAdd4;
		internal DevExpress.XtraEditors.TextEdit txtAdd3;
		internal DevExpress.XtraEditors.TextEdit txtAdd2;
		internal DevExpress.XtraEditors.TextEdit txtAdd1;
		internal DevExpress.XtraEditors.LabelControl LabelControl8;
		internal DevExpress.XtraEditors.LabelControl LabelControl7;
		internal DevExpress.XtraEditors.LabelControl LabelControl6;
		internal DevExpress.XtraEditors.LabelControl LabelControl5;
		internal DevExpress.XtraEditors.ComboBoxEdit cmbClientType;
		internal DevExpress.XtraEditors.SimpleButton btnClose;
		internal DevExpress.XtraEditors.TextEdit txtCPCode;
		internal DevExpress.XtraEditors.GroupControl GroupControl1;
		internal DevExpress.XtraEditors.ComboBoxEdit cmbCLPosnCat;
		internal DevExpress.XtraEditors.LabelControl lblClientCd;
		internal DevExpress.XtraEditors.LabelControl lblCLPosnCat;
		internal DevExpress.XtraEditors.TextEdit txtCurrCd;
		internal DevExpress.XtraEditors.LabelControl lblRegionCode;
		internal DevExpress.XtraEditors.TextEdit txtClientCd;
		internal DevExpress.XtraEditors.LabelControl lblCurrCd;
		internal DevExpress.XtraEditors.TextEdit txtRegionCode;
		internal DevExpress.XtraEditors.TextEdit txtBranchCd;
		internal DevExpress.XtraEditors.LabelControl lblFamilyCode;
		internal DevExpress.XtraEditors.LabelControl lblBranchCd;
		internal DevExpress.XtraEditors.TextEdit txtFamilyCode;
		internal DevExpress.XtraEditors.TextEdit txtClientName;
		internal DevExpress.XtraEditors.LabelControl lblClientName;
		internal DevExpress.XtraEditors.SimpleButton btnSave;
		internal DevExpress.XtraEditors.GroupControl GroupControl2;
		internal DevExpress.XtraEditors.LabelControl LabelControl3;
		internal DevExpress.XtraEditors.TextEdit txtTradingCode;
		internal DevExpress.XtraEditors.LabelControl LabelControl2;
		internal DevExpress.XtraEditors.LabelControl LabelControl1;
		internal DevExpress.XtraEditors.SimpleButton btnBrowse;
		internal DevExpress.XtraEditors.SimpleButton btnCMTMLink;
		internal DevExpress.XtraEditors.ComboBoxEdit cboLimitType;
		internal DevExpress.XtraEditors.LabelControl lblLimitType;
		internal DevExpress.XtraEditors.ComboBoxEdit cmbStatus;
		internal DevExpress.XtraEditors.LabelControl labelControl9;
	}
}
