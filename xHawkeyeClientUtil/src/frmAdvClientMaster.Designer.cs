namespace xHawkeyeClientUtil
{
	public partial class frmAdvClientMaster : DevExpress.XtraEditors.XtraForm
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

		private void InitializeComponent()
		{
			this.grpSettings = new DevExpress.XtraEditors.GroupControl();
			this.grpRMS = new DevExpress.XtraEditors.GroupControl();
			this.chkExcludeFromBrokerMargin = new DevExpress.XtraEditors.CheckEdit();
			this.chkCrossMargin = new DevExpress.XtraEditors.CheckEdit();
			this.chkMTMinFundDeploy = new DevExpress.XtraEditors.CheckEdit();
			this.chkSuspended = new DevExpress.XtraEditors.CheckEdit();
			this.chkRMSCheckedREquired = new DevExpress.XtraEditors.CheckEdit();
			this.chkSPAN = new DevExpress.XtraEditors.CheckEdit();
			this.chkExposure = new DevExpress.XtraEditors.CheckEdit();
			this.chkMTM = new DevExpress.XtraEditors.CheckEdit();
			this.chkPositionLimit = new DevExpress.XtraEditors.CheckEdit();
			this.chkSPAN_SPAN = new DevExpress.XtraEditors.CheckEdit();
			this.chkSPAN_MTM = new DevExpress.XtraEditors.CheckEdit();
			this.chkSPAN_Exposure = new DevExpress.XtraEditors.CheckEdit();
			this.chkMTM_MTM = new DevExpress.XtraEditors.CheckEdit();
			this.chkMTM_MTMPremium = new DevExpress.XtraEditors.CheckEdit();
			this.txtInterestRate = new DevExpress.XtraEditors.TextEdit();
			this.lblInterestRate = new DevExpress.XtraEditors.LabelControl();
			this.txtMarginAlert = new DevExpress.XtraEditors.TextEdit();
			this.lblMarginAlert = new DevExpress.XtraEditors.LabelControl();
			this.txtPositionLimitAlert = new DevExpress.XtraEditors.TextEdit();
			this.lblPositionLimitAlert = new DevExpress.XtraEditors.LabelControl();
			this.txtAddtionalMargin = new DevExpress.XtraEditors.TextEdit();
			this.lblAddtionalMargin = new DevExpress.XtraEditors.LabelControl();
			this.txtMinimumAddtionalMargin = new DevExpress.XtraEditors.TextEdit();
			this.lblMinimumAddtionalMargin = new DevExpress.XtraEditors.LabelControl();
			this.txtConsiderinMarginUtilisation = new DevExpress.XtraEditors.TextEdit();
			this.lblConsiderinMarginUtilisation = new DevExpress.XtraEditors.LabelControl();
			this.txtMarginMode = new DevExpress.XtraEditors.TextEdit();
			this.lblMarginMode = new DevExpress.XtraEditors.LabelControl();
			this.txtAdditionalMarginMode = new DevExpress.XtraEditors.TextEdit();
			this.lblAdditionalMarginMode = new DevExpress.XtraEditors.LabelControl();
			this.tabTables = new System.Windows.Forms.TabControl();
			this.tpSPAN = new System.Windows.Forms.TabPage();
			this.grdSPAN = new DevExpress.XtraGrid.GridControl();
			this.gvSPAN = new DevExpress.XtraGrid.Views.Grid.GridView();
			this.tpExposure = new System.Windows.Forms.TabPage();
			this.grdExposure = new DevExpress.XtraGrid.GridControl();
			this.gvExposure = new DevExpress.XtraGrid.Views.Grid.GridView();
			this.tpMTM = new System.Windows.Forms.TabPage();
			this.grdMTM = new DevExpress.XtraGrid.GridControl();
			this.gvMTM = new DevExpress.XtraGrid.Views.Grid.GridView();
			this.tpPositionLimit = new System.Windows.Forms.TabPage();
			this.grdPositionLimit = new DevExpress.XtraGrid.GridControl();
			this.gvPositionLimit = new DevExpress.XtraGrid.Views.Grid.GridView();
			this.btnOK = new DevExpress.XtraEditors.SimpleButton();
			this.btnClose = new DevExpress.XtraEditors.SimpleButton();
			this.SuspendLayout();
			// 
			// grpSettings
			// 
			this.grpSettings.Location = new System.Drawing.Point(5, 5);
			this.grpSettings.Name = "grpSettings";
			this.grpSettings.Size = new System.Drawing.Size(520, 225);
			this.grpSettings.Text = "Margin";
			// 
			// chkExcludeFromBrokerMargin
			// 
			this.chkExcludeFromBrokerMargin.Location = new System.Drawing.Point(10, 25);
			this.chkExcludeFromBrokerMargin.Name = "chkExcludeFromBrokerMargin";
			this.chkExcludeFromBrokerMargin.Size = new System.Drawing.Size(200, 20);
			this.chkExcludeFromBrokerMargin.Properties.Caption = "Exclude from Broker Margin";
			this.grpSettings.Controls.Add(this.chkExcludeFromBrokerMargin);
			// 
			// chkCrossMargin
			// 
			this.chkCrossMargin.Location = new System.Drawing.Point(10, 50);
			this.chkCrossMargin.Name = "chkCrossMargin";
			this.chkCrossMargin.Size = new System.Drawing.Size(200, 20);
			this.chkCrossMargin.Properties.Caption = "Cross Margin";
			this.grpSettings.Controls.Add(this.chkCrossMargin);
			// 
			// chkMTMinFundDeploy
			// 
			this.chkMTMinFundDeploy.Location = new System.Drawing.Point(10, 75);
			this.chkMTMinFundDeploy.Name = "chkMTMinFundDeploy";
			this.chkMTMinFundDeploy.Size = new System.Drawing.Size(200, 20);
			this.chkMTMinFundDeploy.Properties.Caption = "MTM in Fund Deploy";
			this.grpSettings.Controls.Add(this.chkMTMinFundDeploy);
			// 
			// chkSuspended
			// 
			this.chkSuspended.Location = new System.Drawing.Point(10, 100);
			this.chkSuspended.Name = "chkSuspended";
			this.chkSuspended.Size = new System.Drawing.Size(200, 20);
			this.chkSuspended.Properties.Caption = "Suspended";
			this.grpSettings.Controls.Add(this.chkSuspended);
			// 
			// chkRMSCheckedREquired
			// 
			this.chkRMSCheckedREquired.Location = new System.Drawing.Point(10, 125);
			this.chkRMSCheckedREquired.Name = "chkRMSCheckedREquired";
			this.chkRMSCheckedREquired.Size = new System.Drawing.Size(200, 20);
			this.chkRMSCheckedREquired.Properties.Caption = "RMS Check Required";
			this.grpSettings.Controls.Add(this.chkRMSCheckedREquired);
			// 
			// lblInterestRate
			// 
			this.lblInterestRate.Location = new System.Drawing.Point(225, 28);
			this.lblInterestRate.Name = "lblInterestRate";
			this.lblInterestRate.Size = new System.Drawing.Size(140, 13);
			this.lblInterestRate.Text = "Interest Rate";
			this.grpSettings.Controls.Add(this.lblInterestRate);
			// 
			// txtInterestRate
			// 
			this.txtInterestRate.Location = new System.Drawing.Point(370, 25);
			this.txtInterestRate.Name = "txtInterestRate";
			this.txtInterestRate.Size = new System.Drawing.Size(140, 20);
			this.txtInterestRate.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
			this.grpSettings.Controls.Add(this.txtInterestRate);
			// 
			// lblMarginAlert
			// 
			this.lblMarginAlert.Location = new System.Drawing.Point(225, 52);
			this.lblMarginAlert.Name = "lblMarginAlert";
			this.lblMarginAlert.Size = new System.Drawing.Size(140, 13);
			this.lblMarginAlert.Text = "Margin Alert";
			this.grpSettings.Controls.Add(this.lblMarginAlert);
			// 
			// txtMarginAlert
			// 
			this.txtMarginAlert.Location = new System.Drawing.Point(370, 49);
			this.txtMarginAlert.Name = "txtMarginAlert";
			this.txtMarginAlert.Size = new System.Drawing.Size(140, 20);
			this.txtMarginAlert.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
			this.grpSettings.Controls.Add(this.txtMarginAlert);
			// 
			// lblPositionLimitAlert
			// 
			this.lblPositionLimitAlert.Location = new System.Drawing.Point(225, 76);
			this.lblPositionLimitAlert.Name = "lblPositionLimitAlert";
			this.lblPositionLimitAlert.Size = new System.Drawing.Size(140, 13);
			this.lblPositionLimitAlert.Text = "Position Limit Alert";
			this.grpSettings.Controls.Add(this.lblPositionLimitAlert);
			// 
			// txtPositionLimitAlert
			// 
			this.txtPositionLimitAlert.Location = new System.Drawing.Point(370, 73);
			this.txtPositionLimitAlert.Name = "txtPositionLimitAlert";
			this.txtPositionLimitAlert.Size = new System.Drawing.Size(140, 20);
			this.txtPositionLimitAlert.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
			this.grpSettings.Controls.Add(this.txtPositionLimitAlert);
			// 
			// lblAddtionalMargin
			// 
			this.lblAddtionalMargin.Location = new System.Drawing.Point(225, 100);
			this.lblAddtionalMargin.Name = "lblAddtionalMargin";
			this.lblAddtionalMargin.Size = new System.Drawing.Size(140, 13);
			this.lblAddtionalMargin.Text = "Additional Margin";
			this.grpSettings.Controls.Add(this.lblAddtionalMargin);
			// 
			// txtAddtionalMargin
			// 
			this.txtAddtionalMargin.Location = new System.Drawing.Point(370, 97);
			this.txtAddtionalMargin.Name = "txtAddtionalMargin";
			this.txtAddtionalMargin.Size = new System.Drawing.Size(140, 20);
			this.txtAddtionalMargin.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
			this.grpSettings.Controls.Add(this.txtAddtionalMargin);
			// 
			// lblMinimumAddtionalMargin
			// 
			this.lblMinimumAddtionalMargin.Location = new System.Drawing.Point(225, 124);
			this.lblMinimumAddtionalMargin.Name = "lblMinimumAddtionalMargin";
			this.lblMinimumAddtionalMargin.Size = new System.Drawing.Size(140, 13);
			this.lblMinimumAddtionalMargin.Text = "Min. Additional Margin";
			this.grpSettings.Controls.Add(this.lblMinimumAddtionalMargin);
			// 
			// txtMinimumAddtionalMargin
			// 
			this.txtMinimumAddtionalMargin.Location = new System.Drawing.Point(370, 121);
			this.txtMinimumAddtionalMargin.Name = "txtMinimumAddtionalMargin";
			this.txtMinimumAddtionalMargin.Size = new System.Drawing.Size(140, 20);
			this.txtMinimumAddtionalMargin.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric;
			this.grpSettings.Controls.Add(this.txtMinimumAddtionalMargin);
			// 
			// lblConsiderinMarginUtilisation
			// 
			this.lblConsiderinMarginUtilisation.Location = new System.Drawing.Point(225, 148);
			this.lblConsiderinMarginUtilisation.Name = "lblConsiderinMarginUtilisation";
			this.lblConsiderinMarginUtilisation.Size = new System.Drawing.Size(140, 13);
			this.lblConsiderinMarginUtilisation.Text = "Margin Utilisation";
			this.grpSettings.Controls.Add(this.lblConsiderinMarginUtilisation);
			// 
			// txtConsiderinMarginUtilisation
			// 
			this.txtConsiderinMarginUtilisation.Location = new System.Drawing.Point(370, 145);
			this.txtConsiderinMarginUtilisation.Name = "txtConsiderinMarginUtilisation";
			this.txtConsiderinMarginUtilisation.Size = new System.Drawing.Size(140, 20);
			this.txtConsiderinMarginUtilisation.Properties.MaxLength = 30;
			this.grpSettings.Controls.Add(this.txtConsiderinMarginUtilisation);
			// 
			// lblMarginMode
			// 
			this.lblMarginMode.Location = new System.Drawing.Point(225, 172);
			this.lblMarginMode.Name = "lblMarginMode";
			this.lblMarginMode.Size = new System.Drawing.Size(140, 13);
			this.lblMarginMode.Text = "Margin Mode";
			this.grpSettings.Controls.Add(this.lblMarginMode);
			// 
			// txtMarginMode
			// 
			this.txtMarginMode.Location = new System.Drawing.Point(370, 169);
			this.txtMarginMode.Name = "txtMarginMode";
			this.txtMarginMode.Size = new System.Drawing.Size(140, 20);
			this.txtMarginMode.Properties.MaxLength = 30;
			this.grpSettings.Controls.Add(this.txtMarginMode);
			// 
			// lblAdditionalMarginMode
			// 
			this.lblAdditionalMarginMode.Location = new System.Drawing.Point(225, 196);
			this.lblAdditionalMarginMode.Name = "lblAdditionalMarginMode";
			this.lblAdditionalMarginMode.Size = new System.Drawing.Size(140, 13);
			this.lblAdditionalMarginMode.Text = "Add. Margin Mode";
			this.grpSettings.Controls.Add(this.lblAdditionalMarginMode);
			// 
			// txtAdditionalMarginMode
			// 
			this.txtAdditionalMarginMode.Location = new System.Drawing.Point(370, 193);
			this.txtAdditionalMarginMode.Name = "txtAdditionalMarginMode";
			this.txtAdditionalMarginMode.Size = new System.Drawing.Size(140, 20);
			this.txtAdditionalMarginMode.Properties.MaxLength = 30;
			this.grpSettings.Controls.Add(this.txtAdditionalMarginMode);
			// 
			// grpRMS
			// 
			this.grpRMS.Location = new System.Drawing.Point(5, 235);
			this.grpRMS.Name = "grpRMS";
			this.grpRMS.Size = new System.Drawing.Size(520, 100);
			this.grpRMS.Text = "RMS Checks";
			// 
			// chkSPAN
			// 
			this.chkSPAN.Location = new System.Drawing.Point(10, 25);
			this.chkSPAN.Name = "chkSPAN";
			this.chkSPAN.Size = new System.Drawing.Size(120, 20);
			this.chkSPAN.Properties.Caption = "SPAN";
			this.grpRMS.Controls.Add(this.chkSPAN);
			// 
			// chkExposure
			// 
			this.chkExposure.Location = new System.Drawing.Point(138, 25);
			this.chkExposure.Name = "chkExposure";
			this.chkExposure.Size = new System.Drawing.Size(120, 20);
			this.chkExposure.Properties.Caption = "Exposure";
			this.grpRMS.Controls.Add(this.chkExposure);
			// 
			// chkMTM
			// 
			this.chkMTM.Location = new System.Drawing.Point(266, 25);
			this.chkMTM.Name = "chkMTM";
			this.chkMTM.Size = new System.Drawing.Size(120, 20);
			this.chkMTM.Properties.Caption = "MTM";
			this.grpRMS.Controls.Add(this.chkMTM);
			// 
			// chkPositionLimit
			// 
			this.chkPositionLimit.Location = new System.Drawing.Point(394, 25);
			this.chkPositionLimit.Name = "chkPositionLimit";
			this.chkPositionLimit.Size = new System.Drawing.Size(120, 20);
			this.chkPositionLimit.Properties.Caption = "Position Limit";
			this.grpRMS.Controls.Add(this.chkPositionLimit);
			// 
			// chkSPAN_SPAN
			// 
			this.chkSPAN_SPAN.Location = new System.Drawing.Point(10, 50);
			this.chkSPAN_SPAN.Name = "chkSPAN_SPAN";
			this.chkSPAN_SPAN.Size = new System.Drawing.Size(160, 20);
			this.chkSPAN_SPAN.Properties.Caption = "SPAN: SPAN";
			this.grpRMS.Controls.Add(this.chkSPAN_SPAN);
			// 
			// chkSPAN_MTM
			// 
			this.chkSPAN_MTM.Location = new System.Drawing.Point(180, 50);
			this.chkSPAN_MTM.Name = "chkSPAN_MTM";
			this.chkSPAN_MTM.Size = new System.Drawing.Size(160, 20);
			this.chkSPAN_MTM.Properties.Caption = "SPAN: MTM Loss";
			this.grpRMS.Controls.Add(this.chkSPAN_MTM);
			// 
			// chkSPAN_Exposure
			// 
			this.chkSPAN_Exposure.Location = new System.Drawing.Point(350, 50);
			this.chkSPAN_Exposure.Name = "chkSPAN_Exposure";
			this.chkSPAN_Exposure.Size = new System.Drawing.Size(160, 20);
			this.chkSPAN_Exposure.Properties.Caption = "SPAN: Net Premium";
			this.grpRMS.Controls.Add(this.chkSPAN_Exposure);
			// 
			// chkMTM_MTM
			// 
			this.chkMTM_MTM.Location = new System.Drawing.Point(10, 75);
			this.chkMTM_MTM.Name = "chkMTM_MTM";
			this.chkMTM_MTM.Size = new System.Drawing.Size(160, 20);
			this.chkMTM_MTM.Properties.Caption = "MTM: MTM";
			this.grpRMS.Controls.Add(this.chkMTM_MTM);
			// 
			// chkMTM_MTMPremium
			// 
			this.chkMTM_MTMPremium.Location = new System.Drawing.Point(180, 75);
			this.chkMTM_MTMPremium.Name = "chkMTM_MTMPremium";
			this.chkMTM_MTMPremium.Size = new System.Drawing.Size(160, 20);
			this.chkMTM_MTMPremium.Properties.Caption = "MTM: MTM Premium";
			this.grpRMS.Controls.Add(this.chkMTM_MTMPremium);
			// 
			// tabTables
			// 
			this.tabTables.Location = new System.Drawing.Point(5, 340);
			this.tabTables.Name = "tabTables";
			this.tabTables.Size = new System.Drawing.Size(520, 200);
			// 
			// tpSPAN
			// 
			this.tpSPAN.Name = "tpSPAN";
			this.tpSPAN.Text = "SPAN";
			this.tpSPAN.Controls.Add(this.grdSPAN);
			this.tabTables.TabPages.Add(this.tpSPAN);
			// 
			// grdSPAN
			// 
			this.grdSPAN.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grdSPAN.MainView = this.gvSPAN;
			this.grdSPAN.Name = "grdSPAN";
			this.grdSPAN.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { this.gvSPAN });
			// 
			// gvSPAN
			// 
			this.gvSPAN.GridControl = this.grdSPAN;
			this.gvSPAN.Name = "gvSPAN";
			// 
			// tpExposure
			// 
			this.tpExposure.Name = "tpExposure";
			this.tpExposure.Text = "Exposure";
			this.tpExposure.Controls.Add(this.grdExposure);
			this.tabTables.TabPages.Add(this.tpExposure);
			// 
			// grdExposure
			// 
			this.grdExposure.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grdExposure.MainView = this.gvExposure;
			this.grdExposure.Name = "grdExposure";
			this.grdExposure.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { this.gvExposure });
			// 
			// gvExposure
			// 
			this.gvExposure.GridControl = this.grdExposure;
			this.gvExposure.Name = "gvExposure";
			// 
			// tpMTM
			// 
			this.tpMTM.Name = "tpMTM";
			this.tpMTM.Text = "MTM";
			this.tpMTM.Controls.Add(this.grdMTM);
			this.tabTables.TabPages.Add(this.tpMTM);
			// 
			// grdMTM
			// 
			this.grdMTM.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grdMTM.MainView = this.gvMTM;
			this.grdMTM.Name = "grdMTM";
			this.grdMTM.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { this.gvMTM });
			// 
			// gvMTM
			// 
			this.gvMTM.GridControl = this.grdMTM;
			this.gvMTM.Name = "gvMTM";
			// 
			// tpPositionLimit
			// 
			this.tpPositionLimit.Name = "tpPositionLimit";
			this.tpPositionLimit.Text = "Position Limit";
			this.tpPositionLimit.Controls.Add(this.grdPositionLimit);
			this.tabTables.TabPages.Add(this.tpPositionLimit);
			// 
			// grdPositionLimit
			// 
			this.grdPositionLimit.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grdPositionLimit.MainView = this.gvPositionLimit;
			this.grdPositionLimit.Name = "grdPositionLimit";
			this.grdPositionLimit.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { this.gvPositionLimit });
			// 
			// gvPositionLimit
			// 
			this.gvPositionLimit.GridControl = this.grdPositionLimit;
			this.gvPositionLimit.Name = "gvPositionLimit";
			// 
			// btnOK
			// 
			this.btnOK.Location = new System.Drawing.Point(380, 548);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(70, 23);
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnClose
			// 
			this.btnClose.Location = new System.Drawing.Point(455, 548);
			this.btnClose.Name = "btnClose";
			this.btnClose.Size = new System.Drawing.Size(70, 23);
			this.btnClose.Text = "Close";
			this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
			// 
			// frmAdvClientMaster
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(530, 578);
			this.Controls.Add(this.grpSettings);
			this.Controls.Add(this.grpRMS);
			this.Controls.Add(this.tabTables);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnClose);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.Name = "frmAdvClientMaster";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Advanced Settings";
			this.VisibleChanged += new System.EventHandler(this.frmAdvClientMaster_VisibleChanged);
			this.ResumeLayout(false);
		}

		internal DevExpress.XtraEditors.GroupControl grpSettings;
		internal DevExpress.XtraEditors.GroupControl grpRMS;
		internal DevExpress.XtraEditors.CheckEdit chkExcludeFromBrokerMargin;
		internal DevExpress.XtraEditors.CheckEdit chkCrossMargin;
		internal DevExpress.XtraEditors.CheckEdit chkMTMinFundDeploy;
		internal DevExpress.XtraEditors.CheckEdit chkSuspended;
		internal DevExpress.XtraEditors.CheckEdit chkRMSCheckedREquired;
		internal DevExpress.XtraEditors.CheckEdit chkSPAN;
		internal DevExpress.XtraEditors.CheckEdit chkExposure;
		internal DevExpress.XtraEditors.CheckEdit chkMTM;
		internal DevExpress.XtraEditors.CheckEdit chkPositionLimit;
		internal DevExpress.XtraEditors.CheckEdit chkSPAN_SPAN;
		internal DevExpress.XtraEditors.CheckEdit chkSPAN_MTM;
		internal DevExpress.XtraEditors.CheckEdit chkSPAN_Exposure;
		internal DevExpress.XtraEditors.CheckEdit chkMTM_MTM;
		internal DevExpress.XtraEditors.CheckEdit chkMTM_MTMPremium;
		internal DevExpress.XtraEditors.TextEdit txtInterestRate;
		internal DevExpress.XtraEditors.LabelControl lblInterestRate;
		internal DevExpress.XtraEditors.TextEdit txtMarginAlert;
		internal DevExpress.XtraEditors.LabelControl lblMarginAlert;
		internal DevExpress.XtraEditors.TextEdit txtPositionLimitAlert;
		internal DevExpress.XtraEditors.LabelControl lblPositionLimitAlert;
		internal DevExpress.XtraEditors.TextEdit txtAddtionalMargin;
		internal DevExpress.XtraEditors.LabelControl lblAddtionalMargin;
		internal DevExpress.XtraEditors.TextEdit txtMinimumAddtionalMargin;
		internal DevExpress.XtraEditors.LabelControl lblMinimumAddtionalMargin;
		internal DevExpress.XtraEditors.TextEdit txtConsiderinMarginUtilisation;
		internal DevExpress.XtraEditors.LabelControl lblConsiderinMarginUtilisation;
		internal DevExpress.XtraEditors.TextEdit txtMarginMode;
		internal DevExpress.XtraEditors.LabelControl lblMarginMode;
		internal DevExpress.XtraEditors.TextEdit txtAdditionalMarginMode;
		internal DevExpress.XtraEditors.LabelControl lblAdditionalMarginMode;
		internal System.Windows.Forms.TabControl tabTables;
		internal System.Windows.Forms.TabPage tpSPAN;
		internal DevExpress.XtraGrid.GridControl grdSPAN;
		internal DevExpress.XtraGrid.Views.Grid.GridView gvSPAN;
		internal System.Windows.Forms.TabPage tpExposure;
		internal DevExpress.XtraGrid.GridControl grdExposure;
		internal DevExpress.XtraGrid.Views.Grid.GridView gvExposure;
		internal System.Windows.Forms.TabPage tpMTM;
		internal DevExpress.XtraGrid.GridControl grdMTM;
		internal DevExpress.XtraGrid.Views.Grid.GridView gvMTM;
		internal System.Windows.Forms.TabPage tpPositionLimit;
		internal DevExpress.XtraGrid.GridControl grdPositionLimit;
		internal DevExpress.XtraGrid.Views.Grid.GridView gvPositionLimit;
		internal DevExpress.XtraEditors.SimpleButton btnOK;
		internal DevExpress.XtraEditors.SimpleButton btnClose;
	}
}
