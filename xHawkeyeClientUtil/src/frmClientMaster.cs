/*
 * Edits one client's master record by talking to a handler outside the form through two events.
 * Typing a client code, or picking one in the browse window, raises DataReq with a
 * ClientMasterRequest whose AMDFlag selects the fetch: FillPart for one client, FillPart1 for the
 * browse list. Replies come back through PopulateData and the per-table Populate methods, which
 * switch to the UI thread before touching controls or fields. Save gathers the controls into
 * stReq, takes the advanced settings and tables from the child windows if they exist, and raises
 * DataSave. The margin tables are shared by reference with frmAdvClientMaster and frmCMTMLink.
 */
using System;
using DevExpress.XtraEditors.Controls;

namespace xHawkeyeClientUtil
{
	public partial class frmClientMaster
	{
#region Custom Methode
		public frmClientMaster()
		{
            InitializeComponent();
        }
#endregion
#region Custom Event Handlers
        /// <summary>
        /// Builds a fresh request from the controls on every click, so nothing from an earlier save
        /// or load carries over except through the advanced request and the tables. The save is
        /// raised through m_DataSave directly, so a DataSave handler must be attached before the
        /// user can press Save.
        /// </summary>
        private void btnSave_Click(object sender, System.EventArgs e)
        {
			if (cmbExchName.SelectedItem == null || cmbStatus.SelectedItem == null) {
				System.Windows.Forms.MessageBox.Show("Select an exchange and a status.");
				return;
			}
			stReq = new xHawkEyeStructures.mdlStructures.ClientMasterRequest();
			stReq.ClientCode = txtClientCd.Text;
			stReq.ClientName = txtClientName.Text;
			stReq.RegionCode = txtRegionCode.Text;
			stReq.BranchCode = txtBranchCd.Text;
			stReq.FamilyCode = txtFamilyCode.Text;
			stReq.CurrCode = txtCurrCd.Text;
			// Conv2Str is applied to the selected item, so the stored category is the item's text,
			// one of the strings the designer put in the list.
			stReq.CLPosnCat = ClassLibrary.mdlCommon.Conv2Str(cmbCLPosnCat.SelectedItem);			

			object[] sEISSegments = xHawkEyeStructures.Custom.GetAllSegmentsAllowed(gblvar);

			// Requires an exchange and a status to be selected; the check at the top returns
			// before this point when either is missing.
			stReq.Seg = ((xHawkEyeStructures.Custom.ExchSegment)(((ClassLibrary.clsValDescPair)(cmbExchName.SelectedItem)).Value));
			stReq.TradingCode = txtTradingCode.Text;
			stReq.CPCode = txtCPCode.Text;
			stReq.ClientType = ClassLibrary.mdlCommon.Conv2Str(cmbClientType.SelectedItem);
			stReq.Add1 = txtAdd1.Text;
			stReq.Add2 = txtAdd2.Text;
			stReq.Add3 = txtAdd3.Text;
			stReq.Add4 = txtAdd4.Text;
			stReq.PhnNo = txtPhnNo.Text;
			stReq.MobNo = txtMobileNo.Text;
			stReq.EmailId = txtEmailId.Text;
			stReq.LimitType = ClassLibrary.mdlCommon.Conv2Str(cboLimitType.SelectedItem);
            stReq.Status = ((xHawkEyeStructures.mdlStructures.eClientStatus)(((ClassLibrary.clsValDescPair)(cmbStatus.SelectedItem)).Value));
			// Every save is sent as Insert, whether the client was loaded from the store or typed
			// in fresh.
			stReq.AMDFlag = xHawkEyeStructures.mdlStructures.eAMDFlag.Insert;
            
			// The advanced window owns the edited margin settings once it exists, so its request
			// replaces this form's before the save, and so do the tables it was handed when shown
			// (a window never shown holds none). The client code is copied again so it matches
			// the code that is being saved.
			if ((m_ofrmAdvClientMaster != null)) 
            {
				oAdvClientMasterRequest = m_ofrmAdvClientMaster.oAdvClientMasterRequest;
				oAdvClientMasterRequest.ClientCode = stReq.ClientCode;
				dtSPAN = m_ofrmAdvClientMaster.dtSPAN ?? dtSPAN;
				dtExposure = m_ofrmAdvClientMaster.dtExposure ?? dtExposure;
				dtMTM = m_ofrmAdvClientMaster.dtMTM ?? dtMTM;
				dtPositionLimit = m_ofrmAdvClientMaster.dtPositionLimit ?? dtPositionLimit;
			}

            // The link window's table is taken as is, even when it holds none, whereas the
            // advanced tables above keep this form's own table when the child's is null.
            if ((m_ofrmCMTMLink != null)) 
            {
				dtCMTMLink = m_ofrmCMTMLink.dtCMTMLink;
			}
			// All seven arguments go out in one call; the tables are passed by reference, so the
			// handler sees the same DataTable objects the child windows edited.
			m_DataSave.Invoke(stReq, oAdvClientMasterRequest, dtSPAN, dtExposure, dtMTM, dtPositionLimit, dtCMTMLink);
		}
		
		/// <summary>
		/// The browse window is created once and reused until it is disposed, so its list and
		/// handler survive between clicks.
		/// </summary>
		private void btnBrowse_Click(object sender, System.EventArgs e)
		{
			try {
                if (!(m_ofrmBrowse != null && !m_ofrmBrowse.IsDisposed))
                    m_ofrmBrowse = new frmMasterData(xHawkEyeStructures.mdlStructures.eMasterData.eClient);

                m_ofrmBrowse.Title = "Client Master";
                
				// A local request that shadows the stReq field; FillPart1 asks for the browse
				// list, not one client.
				xHawkEyeStructures.mdlStructures.ClientMasterRequest stReq = new xHawkEyeStructures.mdlStructures.ClientMasterRequest();
				stReq.AMDFlag = xHawkEyeStructures.mdlStructures.eAMDFlag.FillPart1;
				// The list request is raised before the dialog opens. PopulateData sends rows to
				// the browse window only while that window is visible, and fills this form's
				// fields otherwise.
				m_DataReq.Invoke(stReq);
                // Removing before adding leaves exactly one ReqData1 handler on a reused window;
                // adding alone would call ReqData1 once more for each earlier click.
                this.m_ofrmBrowse.DataReq -= new DgDataReq1(ReqData1);
                this.m_ofrmBrowse.DataReq += new DgDataReq1(ReqData1);
				m_ofrmBrowse.ShowDialog();

			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}
		}		

		/// <summary>
		/// Hands the current margin tables and the client code and exchange text to the advanced
		/// window before showing it modally. The tables are assigned by reference, so rows edited
		/// there are the rows btnSave_Click later sends.
		/// </summary>
		private void btnAdvSettings_Click(object sender, System.EventArgs e)
		{
			try {
                if (!(m_ofrmAdvClientMaster != null && !m_ofrmAdvClientMaster.IsDisposed))
                    m_ofrmAdvClientMaster = new frmAdvClientMaster();
				m_ofrmAdvClientMaster.dtSPAN = dtSPAN;
				m_ofrmAdvClientMaster.dtExposure = dtExposure;
				m_ofrmAdvClientMaster.dtMTM = dtMTM;
				m_ofrmAdvClientMaster.dtPositionLimit = dtPositionLimit;

				// The code and exchange are read from the controls at click time; if the user
				// changes them after closing the window, btnSave_Click copies the client code
				// again but not the exchange.
				m_ofrmAdvClientMaster.oAdvClientMasterRequest.ClientCode = txtClientCd.Text;
				m_ofrmAdvClientMaster.oAdvClientMasterRequest.ExchName = cmbExchName.Text;
				m_ofrmAdvClientMaster.ShowDialog();
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}
		}

		private void txtClientCd_EditValueChanged(object sender, System.EventArgs e)
		{
		}
		
		/// <summary>
		/// Same reuse pattern as the browse and advanced windows. The link table is handed over by
		/// reference, and btnSave_Click reads it back from the window when the window exists.
		/// </summary>
		private void btnCMTMLink_Click(object sender, System.EventArgs e)
		{
			//Here you will be able to capture CP Client Code, CP Employee Code, CP Login Id and TM Login Id
			//for additional trading

            if (!(m_ofrmCMTMLink != null && !m_ofrmCMTMLink.IsDisposed))
                m_ofrmCMTMLink = new frmCMTMLink();
            m_ofrmCMTMLink.Title = "CM-TM Link";
            m_ofrmCMTMLink.dtCMTMLink = dtCMTMLink;
			m_ofrmCMTMLink.ClientCode = txtClientCd.Text;
			m_ofrmCMTMLink.ShowDialog();
		}		

		/// <summary>
		/// Also wired to cboLimitType's SelectedIndexChanged, but it always reads
		/// cmbClientType.Text, so changing the limit type only re-applies the current client type.
		/// Only the exact text CP shows the link button and the limit type pair; TM or no selection
		/// hides them.
		/// </summary>
		private void cmbClientType_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try {
				btnCMTMLink.Visible = (cmbClientType.Text == "CP" ? true : false);
				lblLimitType.Visible = (cmbClientType.Text == "CP" ? true : false);
				cboLimitType.Visible = (cmbClientType.Text == "CP" ? true : false);
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}

        /// <summary>
        /// Fills the exchange list from gblvar, so gblvar has to be set before the form loads. Each
        /// status item pairs the enum value with its name; btnSave_Click casts the pair's Value
        /// back to eClientStatus.
        /// </summary>
        private void frmClientMaster_Load(object sender, EventArgs e)
		{
            cmbExchName.Properties.Items.AddRange(xHawkEyeStructures.Custom.GetAllSegmentsAllowed(gblvar));

            foreach (object eStatus in Enum.GetValues(typeof(xHawkEyeStructures.mdlStructures.eClientStatus)))
            {
                cmbStatus.Properties.Items.Add(new ClassLibrary.clsValDescPair(eStatus, eStatus.ToString()));
            }		
		}

        private void btnClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		/// <summary>
		/// Runs when focus leaves the code box. A code that is empty or only spaces sends nothing,
		/// so tabbing through a blank box does not hit the handler. The text is sent untrimmed.
		/// </summary>
		private void txtClientCd_Leave(object sender, System.EventArgs e)
		{
			try {
				if (txtClientCd.Text.Trim() != ""){
					xHawkEyeStructures.mdlStructures.ClientMasterRequest stReq = new xHawkEyeStructures.mdlStructures.ClientMasterRequest();
					stReq.AMDFlag = xHawkEyeStructures.mdlStructures.eAMDFlag.FillPart;
					stReq.ClientCode = txtClientCd.Text;
					//Sends the signal to AppManager
					m_DataReq.Invoke(stReq);
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}
        
		/// <summary>
		/// Called by the browse window with the chosen row. Hiding the browse window first matters:
		/// PopulateData checks its Visible flag, so the FillPart reply that follows fills this
		/// form's fields instead of going back into the browse list.
		/// </summary>
		private void ReqData1(string sClientCode, string sExchName)
		{			
			//Lets say: OnMasterData Request

			m_ofrmBrowse.Visible = false;
			txtClientCd.Text = sClientCode;
			xHawkEyeStructures.mdlStructures.ClientMasterRequest stReq = new xHawkEyeStructures.mdlStructures.ClientMasterRequest();
            stReq.AMDFlag = xHawkEyeStructures.mdlStructures.eAMDFlag.FillPart;
			stReq.ClientCode = txtClientCd.Text;
			stReq.ExchName = sExchName;

			// Unlike btnBrowse_Click and txtClientCd_Leave, there is no try here, so an exception
			// from the request goes back to the browse window's caller.
			m_DataReq.Invoke(stReq);            
		}

        /// <summary>
        /// Called from outside, possibly on another thread; Invoke re-enters this method on the UI
        /// thread and blocks the caller until it finishes. A null table is ignored.
        /// </summary>
        public void PopulateData(System.Data.DataTable dt)
		{
			//Here you need to display the data on the appropriate Widgets.
			try {
				if (this.InvokeRequired) {
					dg_PopulateData dgPopulate = new dg_PopulateData(PopulateData);
					this.Invoke(dgPopulate, new object[] { dt });
				} else {
                    if (dt != null)
                    {
						bool blnFlag = true;
						// A visible browse window means the reply is the FillPart1 list, so the
						// whole table goes there and no field is touched.
						if (m_ofrmBrowse != null) {
							if (m_ofrmBrowse.Visible == true) {
								m_ofrmBrowse.PopulateData(dt);
								blnFlag = false;
							}
						}

						// Only row 0 is read, and each column is optional: a missing column leaves
						// its control and field unchanged. A table with columns but no rows throws
						// on Rows[0], and the catch below logs it with whatever fields came before
						// left filled.
						if (blnFlag == true) {
							if (dt.Columns.IndexOf("RegionCode") != -1)
								txtRegionCode.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["RegionCode"]);
							if (dt.Columns.IndexOf("ClientName") != -1)
								txtClientName.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ClientName"]);
							if (dt.Columns.IndexOf("BranchCode") != -1)
								txtBranchCd.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["BranchCode"]);
							if (dt.Columns.IndexOf("FamilyCode") != -1)
								txtFamilyCode.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["FamilyCode"]);
							if (dt.Columns.IndexOf("CurrCode") != -1)
								txtCurrCd.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["CurrCode"]);
							if (dt.Columns.IndexOf("ClientPosnCat") != -1)
								cmbCLPosnCat.SelectedItem = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ClientPosnCat"]);

							// The stored number is cast to ExchSegment and matched by name against
							// each list item's text with spaces removed. The loop does not stop at
							// the first match, so if two items contain the name the later index
							// wins. If none matches, the SelectedItem assignment above is all that
							// is applied.
							if (dt.Columns.IndexOf("seg") != -1) {
								xHawkEyeStructures.Custom.ExchSegment eSeg = (xHawkEyeStructures.Custom.ExchSegment)ClassLibrary.mdlCommon.Conv2Int(dt.Rows[0]["seG"].ToString());
								cmbExchName.SelectedItem = eSeg.ToString();
								for (int i = 0; i <= cmbExchName.Properties.Items.Count - 1; i++) {
									if (cmbExchName.Properties.Items[i].ToString().Replace(" ", "").Contains(eSeg.ToString()))
										cmbExchName.SelectedIndex = i;
								}
							}

							// Same name match as the exchange, run against the text each status
							// item shows.
							if (dt.Columns.IndexOf("status") != -1) {
								xHawkEyeStructures.mdlStructures.eClientStatus eState = ((xHawkEyeStructures.mdlStructures.eClientStatus)(ClassLibrary.mdlCommon.Conv2Int(dt.Rows[0]["status"].ToString())));
								cmbStatus.SelectedItem = eState.ToString();
								for (int i = 0; i <= cmbStatus.Properties.Items.Count - 1; i++) {
									if (cmbStatus.Properties.Items[i].ToString().Replace(" ", "").Contains(eState.ToString()))
										cmbStatus.SelectedIndex = i;
								}
							}

							if (dt.Columns.IndexOf("TradingCode") != -1)
								txtTradingCode.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["TradingCode"]);
							if (dt.Columns.IndexOf("CPCode") != -1)
								txtCPCode.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["CPCode"]);
							// Client type needs an exact text match against CP or TM; any other
							// value leaves the selection as it was. Setting SelectedIndex fires
							// cmbClientType_SelectedIndexChanged, which updates the CP-only
							// controls.
							if (dt.Columns.IndexOf("ClientType") != -1) {
								for (int i = 0; i <= cmbClientType.Properties.Items.Count - 1; i++) {
									if (cmbClientType.Properties.Items[i].ToString() == ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ClientType"]))
										cmbClientType.SelectedIndex = i;
								}
							}
							if (dt.Columns.IndexOf("Address1") != -1)
								txtAdd1.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address1"]);
							if (dt.Columns.IndexOf("Address2") != -1)
								txtAdd2.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address2"]);
							if (dt.Columns.IndexOf("Address3") != -1)
								txtAdd3.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address3"]);
							if (dt.Columns.IndexOf("Address4") != -1)
								txtAdd4.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address4"]);
							if (dt.Columns.IndexOf("PhoneNo") != -1)
								txtPhnNo.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["PhoneNo"]);
							if (dt.Columns.IndexOf("MobileNo") != -1)
								txtMobileNo.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["MobileNo"]);
							if (dt.Columns.IndexOf("EmailId") != -1)
								txtEmailId.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["EmailId"]);
							if (dt.Columns.IndexOf("PositionLimitCPTM") != -1)
								cboLimitType.Text = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["PositionLimitCPTM"]);
							//Pass the values to internal structure
							if (dt.Columns.IndexOf("RegionCode") != -1)
								stReq.ClientCode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["RegionCode"]);
							if (dt.Columns.IndexOf("ClientName") != -1)
								stReq.ClientName = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ClientName"]);
							if (dt.Columns.IndexOf("BranchCode") != -1)
								stReq.BranchCode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["BranchCode"]);
							if (dt.Columns.IndexOf("FamilyCode") != -1)
								stReq.FamilyCode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["FamilyCode"]);
							if (dt.Columns.IndexOf("CurrCode") != -1)
								stReq.CurrCode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["CurrCode"]);
							if (dt.Columns.IndexOf("ClientPosnCat") != -1)
								stReq.CLPosnCat = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ClientPosnCat"]);
							if (dt.Columns.IndexOf("ExchName") != -1)
								stReq.ExchName = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ExchName"]);
							if (dt.Columns.IndexOf("TradingCode") != -1)
								stReq.TradingCode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["TradingCode"]);
							if (dt.Columns.IndexOf("CPCode") != -1)
								stReq.CPCode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["CPCode"]);
							if (dt.Columns.IndexOf("ClientType") != -1)
								stReq.ClientType = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ClientType"]);
							if (dt.Columns.IndexOf("Address1") != -1)
								stReq.Add1 = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address1"]);
							if (dt.Columns.IndexOf("Address2") != -1)
								stReq.Add2 = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address2"]);
							if (dt.Columns.IndexOf("Address3") != -1)
								stReq.Add3 = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address3"]);
							if (dt.Columns.IndexOf("Address4") != -1)
								stReq.Add4 = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["Address4"]);
							if (dt.Columns.IndexOf("PhoneNo") != -1)
								stReq.PhnNo = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["PhoneNo"]);
							if (dt.Columns.IndexOf("MobileNo") != -1)
								stReq.MobNo = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["MobileNo"]);
							if (dt.Columns.IndexOf("EmailId") != -1)
								stReq.EmailId = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["EmailId"]);
							if (dt.Columns.IndexOf("PositionLimitCPTM") != -1)
								stReq.LimitType = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["PositionLimitCPTM"]);

							// The advanced settings go into this form's own request object. The
							// 16-bit flags are stored in underscore-prefixed fields, and the
							// values use Conv2Sng.
							if (dt.Columns.IndexOf("ExcludeFromBrokerMargin") != -1)
								oAdvClientMasterRequest._ExcludeFromBrokerMargin = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["ExcludeFromBrokerMargin"]);
							if (dt.Columns.IndexOf("CrossMargin") != -1)
								oAdvClientMasterRequest._CrossMargin = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["CrossMargin"]);
							if (dt.Columns.IndexOf("InterestRate") != -1)
								oAdvClientMasterRequest.InterestRate = ClassLibrary.mdlCommon.Conv2Sng(dt.Rows[0]["InterestRate"]);
							if (dt.Columns.IndexOf("MTMinFundDeploy") != -1)
								oAdvClientMasterRequest._MTMinFundDeploy = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["MTMinFundDeploy"]);
							if (dt.Columns.IndexOf("MarginAlert") != -1)
								oAdvClientMasterRequest.MarginAlert = ClassLibrary.mdlCommon.Conv2Sng(dt.Rows[0]["MarginAlert"]);
							if (dt.Columns.IndexOf("PositionlimitAlert") != -1)
								oAdvClientMasterRequest.PositionLimitAlert = ClassLibrary.mdlCommon.Conv2Sng(dt.Rows[0]["PositionlimitAlert"]);
							if (dt.Columns.IndexOf("ConsiderinMarginUtilisation") != -1)
								oAdvClientMasterRequest.ConsiderinMarginUtilisation = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["ConsiderinMarginUtilisation"]);
							if (dt.Columns.IndexOf("Suspended") != -1)
								oAdvClientMasterRequest._Suspended = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["Suspended"]);
							if (dt.Columns.IndexOf("MarginMode") != -1)
								oAdvClientMasterRequest.MarginMode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["MarginMode"]);
							if (dt.Columns.IndexOf("AdditionalMarginMode") != -1)
								oAdvClientMasterRequest.AdditionalMarginMode = ClassLibrary.mdlCommon.Conv2Str(dt.Rows[0]["AdditionalMarginMode"]);
							if (dt.Columns.IndexOf("AddtionalMargin") != -1)
								oAdvClientMasterRequest.AddtionalMargin = ClassLibrary.mdlCommon.Conv2Sng(dt.Rows[0]["AddtionalMargin"]);
							if (dt.Columns.IndexOf("MinimumAddtionalMargin") != -1)
								oAdvClientMasterRequest.MinimumAddtionalMargin = ClassLibrary.mdlCommon.Conv2Sng(dt.Rows[0]["MinimumAddtionalMargin"]);
							if (dt.Columns.IndexOf("RMSCheckedREquired") != -1)
								oAdvClientMasterRequest._RMSCheckedREquired = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["RMSCheckedREquired"]);

							if (dt.Columns.IndexOf("SPAN") != -1)
								oAdvClientMasterRequest._SPAN = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["SPAN"]);
							if (dt.Columns.IndexOf("Exposure") != -1)
								oAdvClientMasterRequest._Exposure = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["Exposure"]);
							if (dt.Columns.IndexOf("MTM") != -1)
								oAdvClientMasterRequest._MTM = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["MTM"]);
							if (dt.Columns.IndexOf("PositionLimit") != -1)
								oAdvClientMasterRequest._PositionLimit = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["PositionLimit"]);

							// The SPAN_MTMLoss and SPAN_NetPremium columns feed _SPAN_MTM and
							// _SPAN_Exposure, so the column and field names differ here.
							if (dt.Columns.IndexOf("SPAN_SPAN") != -1)
								oAdvClientMasterRequest._SPAN_SPAN = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["SPAN_SPAN"]);
							if (dt.Columns.IndexOf("SPAN_MTMLoss") != -1)
								oAdvClientMasterRequest._SPAN_MTM = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["SPAN_MTMLoss"]);
							if (dt.Columns.IndexOf("SPAN_NetPremium") != -1)
								oAdvClientMasterRequest._SPAN_Exposure = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["SPAN_NetPremium"]);
							if (dt.Columns.IndexOf("MTM_MTM") != -1)
								oAdvClientMasterRequest._MTM_MTM = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["MTM_MTM"]);
							if (dt.Columns.IndexOf("MTM_MTMPremium") != -1)
								oAdvClientMasterRequest._MTM_MTMPremium = ClassLibrary.mdlCommon.Conv2Int16(dt.Rows[0]["MTM_MTMPremium"]);

							// The advanced window is created here if it is missing, so the loaded
							// settings go into it before the user opens it. From then on
							// btnSave_Click takes its request object rather than this form's own.
							if (!(m_ofrmAdvClientMaster != null && !m_ofrmAdvClientMaster.IsDisposed))
								m_ofrmAdvClientMaster = new frmAdvClientMaster();
							// Pushes the loaded settings into the window ahead of time, so opening
							// Advance Settings shows them without another request.
							m_ofrmAdvClientMaster.PopulateData(oAdvClientMasterRequest);
						}
					}
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}            
		}
        
		/// <summary>
		/// Stores the SPAN table for later hand-off to the advanced window and the save. A null
		/// table keeps the previous one. The table replaces the old reference, so a window already
		/// holding the old one keeps it until btnAdvSettings_Click hands it the new one.
		/// </summary>
		public void PopulateDataSPAN(System.Data.DataTable dt)
		{
			try {
				if (this.InvokeRequired) {
					dg_PopulateDataSPAN dgPopulateSPAN = new dg_PopulateDataSPAN(PopulateDataSPAN);
					this.Invoke(dgPopulateSPAN, new object[] { dt });
				} else {
					if (dt != null)
					dtSPAN = dt;
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}
		
		/// <summary>
		/// Same pattern as PopulateDataSPAN, for the Exposure table.
		/// </summary>
		public void PopulateDataExposure(System.Data.DataTable dt)
		{
			try {
				if (this.InvokeRequired) {
					dg_PopulateDataExposure dgPopulateExposure = new dg_PopulateDataExposure(PopulateDataExposure);
					this.Invoke(dgPopulateExposure, new object[] { dt });
				} else {
					if (dt != null)
					dtExposure = dt;
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}
		
		/// <summary>
		/// Same pattern as PopulateDataSPAN, for the MTM table.
		/// </summary>
		public void PopulateDataMTM(System.Data.DataTable dt)
		{
			try {
				if (this.InvokeRequired) {
					dg_PopulateDataMTM dgPopulateMTM = new dg_PopulateDataMTM(PopulateDataMTM);
					this.Invoke(dgPopulateMTM, new object[] { dt });
				} else {
					if (dt != null)
					dtMTM = dt;
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}
		
		/// <summary>
		/// Same pattern as PopulateDataSPAN, for the position limit table.
		/// </summary>
		public void PopulateDataPositionLimit(System.Data.DataTable dt)
		{
			try {
				if (this.InvokeRequired) {
					dg_PopulateDataPositionLimit dgPopulatePositionLimit = new dg_PopulateDataPositionLimit(PopulateDataPositionLimit);
					this.Invoke(dgPopulatePositionLimit, new object[] { dt });
				} else {
					if (dt != null)
					dtPositionLimit = dt;
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}
		
		/// <summary>
		/// Same pattern as PopulateDataSPAN, for the CP/TM link table, which btnCMTMLink_Click
		/// hands to the link window.
		/// </summary>
		public void PopulateDataCMTMLink(System.Data.DataTable dt)
		{
			try {
				if (this.InvokeRequired) {
					dg_PopulateDataCMTMLink dgPopulateCMTMLink = new dg_PopulateDataCMTMLink(PopulateDataCMTMLink);
					this.Invoke(dgPopulateCMTMLink, new object[] { dt });
				} else {
					if (dt != null)
					dtCMTMLink = dt;
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}

		/// <summary>
		/// Lets the handler outside the form report errors from any thread. The message box is
		/// shown on the UI thread, and because Invoke is synchronous the calling thread waits until
		/// the user closes it.
		/// </summary>
		public void ShowErrMsg(string sErrMsg)
		{
			try {
				if (this.InvokeRequired) {
					dg_ShowErrMsg dgShowErrMsg = new dg_ShowErrMsg(ShowErrMsg);
					this.Invoke(dgShowErrMsg, new object[] { sErrMsg });
				} else {
					System.Windows.Forms.MessageBox.Show(sErrMsg);
				}
			} catch (Exception ex) {
				ClassLibrary.mdlCommon.ErrorLog(ex);
			}			
		}
#endregion
	}
}
