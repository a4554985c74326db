using System;
using System.Data;

namespace xHawkeyeClientUtil
{
	/// <summary>
	/// Advanced settings of one client: the margin flags and amounts of AdvClientMasterRequest and the
	/// SPAN, exposure, MTM and position limit tables. frmClientMaster fills it (PopulateData and the
	/// table fields), shows it from its Advanced button, and reads the request and the tables back
	/// when it saves. OK keeps the edits; Close leaves the request as it was. Closing a modal window only hides it,
	/// so the same window and its settings are shown again next time.
	/// </summary>
	public partial class frmAdvClientMaster
	{
		public xHawkEyeStructures.mdlStructures.AdvClientMasterRequest oAdvClientMasterRequest = new xHawkEyeStructures.mdlStructures.AdvClientMasterRequest();
		public DataTable dtSPAN;
		public DataTable dtExposure;
		public DataTable dtMTM;
		public DataTable dtPositionLimit;

		public frmAdvClientMaster()
		{
			InitializeComponent();
		}

		public void PopulateData(xHawkEyeStructures.mdlStructures.AdvClientMasterRequest oReq)
		{
			try {
				oAdvClientMasterRequest = oReq;
				ShowData();
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}
		}

		private void ShowData()
		{
			chkExcludeFromBrokerMargin.Checked = oAdvClientMasterRequest.ExcludeFromBrokerMargin;
			chkCrossMargin.Checked = oAdvClientMasterRequest.CrossMargin;
			chkMTMinFundDeploy.Checked = oAdvClientMasterRequest.MTMinFundDeploy;
			chkSuspended.Checked = oAdvClientMasterRequest.Suspended;
			chkRMSCheckedREquired.Checked = oAdvClientMasterRequest.RMSCheckedREquired;
			txtInterestRate.Text = oAdvClientMasterRequest.InterestRate.ToString();
			txtMarginAlert.Text = oAdvClientMasterRequest.MarginAlert.ToString();
			txtPositionLimitAlert.Text = oAdvClientMasterRequest.PositionLimitAlert.ToString();
			txtAddtionalMargin.Text = oAdvClientMasterRequest.AddtionalMargin.ToString();
			txtMinimumAddtionalMargin.Text = oAdvClientMasterRequest.MinimumAddtionalMargin.ToString();
			txtConsiderinMarginUtilisation.Text = oAdvClientMasterRequest.ConsiderinMarginUtilisation;
			txtMarginMode.Text = oAdvClientMasterRequest.MarginMode;
			txtAdditionalMarginMode.Text = oAdvClientMasterRequest.AdditionalMarginMode;
			chkSPAN.Checked = oAdvClientMasterRequest.SPAN;
			chkExposure.Checked = oAdvClientMasterRequest.Exposure;
			chkMTM.Checked = oAdvClientMasterRequest.MTM;
			chkPositionLimit.Checked = oAdvClientMasterRequest.PositionLimit;
			chkSPAN_SPAN.Checked = oAdvClientMasterRequest.SPAN_SPAN;
			chkSPAN_MTM.Checked = oAdvClientMasterRequest.SPAN_MTM;
			chkSPAN_Exposure.Checked = oAdvClientMasterRequest.SPAN_Exposure;
			chkMTM_MTM.Checked = oAdvClientMasterRequest.MTM_MTM;
			chkMTM_MTMPremium.Checked = oAdvClientMasterRequest.MTM_MTMPremium;
		}

		/// <summary>
		/// Each showing starts from the request and the tables frmClientMaster handed in.
		/// </summary>
		private void frmAdvClientMaster_VisibleChanged(object sender, EventArgs e)
		{
			try {
				if (!this.Visible)
					return;
				this.Text = "Advanced Settings " + oAdvClientMasterRequest.ClientCode.Trim() + " " + oAdvClientMasterRequest.ExchName.Trim();
				ShowData();
				grdSPAN.DataSource = dtSPAN;
				gvSPAN.PopulateColumns();
				grdExposure.DataSource = dtExposure;
				gvExposure.PopulateColumns();
				grdMTM.DataSource = dtMTM;
				gvMTM.PopulateColumns();
				grdPositionLimit.DataSource = dtPositionLimit;
				gvPositionLimit.PopulateColumns();
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			try {
				oAdvClientMasterRequest.ExcludeFromBrokerMargin = chkExcludeFromBrokerMargin.Checked;
				oAdvClientMasterRequest.CrossMargin = chkCrossMargin.Checked;
				oAdvClientMasterRequest.MTMinFundDeploy = chkMTMinFundDeploy.Checked;
				oAdvClientMasterRequest.Suspended = chkSuspended.Checked;
				oAdvClientMasterRequest.RMSCheckedREquired = chkRMSCheckedREquired.Checked;
				oAdvClientMasterRequest.InterestRate = ClassLibrary.mdlCommon.Conv2Sng(txtInterestRate.Text);
				oAdvClientMasterRequest.MarginAlert = ClassLibrary.mdlCommon.Conv2Sng(txtMarginAlert.Text);
				oAdvClientMasterRequest.PositionLimitAlert = ClassLibrary.mdlCommon.Conv2Sng(txtPositionLimitAlert.Text);
				oAdvClientMasterRequest.AddtionalMargin = ClassLibrary.mdlCommon.Conv2Sng(txtAddtionalMargin.Text);
				oAdvClientMasterRequest.MinimumAddtionalMargin = ClassLibrary.mdlCommon.Conv2Sng(txtMinimumAddtionalMargin.Text);
				oAdvClientMasterRequest.ConsiderinMarginUtilisation = txtConsiderinMarginUtilisation.Text;
				oAdvClientMasterRequest.MarginMode = txtMarginMode.Text;
				oAdvClientMasterRequest.AdditionalMarginMode = txtAdditionalMarginMode.Text;
				oAdvClientMasterRequest.SPAN = chkSPAN.Checked;
				oAdvClientMasterRequest.Exposure = chkExposure.Checked;
				oAdvClientMasterRequest.MTM = chkMTM.Checked;
				oAdvClientMasterRequest.PositionLimit = chkPositionLimit.Checked;
				oAdvClientMasterRequest.SPAN_SPAN = chkSPAN_SPAN.Checked;
				oAdvClientMasterRequest.SPAN_MTM = chkSPAN_MTM.Checked;
				oAdvClientMasterRequest.SPAN_Exposure = chkSPAN_Exposure.Checked;
				oAdvClientMasterRequest.MTM_MTM = chkMTM_MTM.Checked;
				oAdvClientMasterRequest.MTM_MTMPremium = chkMTM_MTMPremium.Checked;
				this.Close();
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}
		}

		private void btnClose_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
