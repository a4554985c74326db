/*
 * A data-entry form for one kind of master record (a member, a segment-wise holiday or a tender
 * symbol), chosen by the eMasterData value given to the constructor. On load it shows only that
 * kind's panel, fills its combo boxes and resizes itself around it. Save packs the visible panel's
 * values into a MasterRequest and raises DataSave. Browse opens a frmMasterData dialog and raises
 * DataReq, and picking a row there raises a second DataReq. Replies come back through
 * PopulateDataBrowse, PopulateData and ShowErrMsg, which move onto the UI thread with Invoke
 * before touching controls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using DevExpress.XtraEditors;
using ClassLibrary;
using Custom = xHawkEyeStructures.Custom;
using ExchSegment = xHawkEyeStructures.Custom.ExchSegment;
using eMasterData = xHawkEyeStructures.mdlStructures.eMasterData;
using MasterRequest = xHawkEyeStructures.mdlStructures.MasterRequest;
using eClientStatus = xHawkEyeStructures.mdlStructures.eClientStatus;
using eTenderType = xHawkEyeStructures.mdlStructures.eTenderType;
using eAMDFlag = xHawkEyeStructures.mdlStructures.eAMDFlag;
using GlobalVars = xHawkEyeStructures.mdlCommon.GlobalVars;


namespace xHawkeyeClientUtil
{
    public partial class frmMaster : XtraForm
    {
        #region "======  V a r i a b l e s  ======"

        /// <summary>
        /// Raised with AMDFlag Browse to ask for the listing and with BrowseData to ask for one
        /// picked record. The handlers call it with no null check, so an unsubscribed event throws
        /// and the exception is only logged.
        /// </summary>
        public event DgDataReq DataReq;
        /// <summary>
        /// Raised by Save with the request built from the visible panel. It is the only way a save
        /// leaves this form.
        /// </summary>
        public event DgDataSave DataSave;


        /// <summary>
        /// Fixed at construction; the load, save and browse handlers all switch on it. A value
        /// matching none of the three cases leaves every panel hidden.
        /// </summary>
        private eMasterData MasterData;
        /// <summary>
        /// Created on the first Browse and reused until it is disposed. PopulateData and
        /// PopulateDataBrowse pass rows to it only while it is visible.
        /// </summary>
        private frmMasterData m_ofrmBrowse;
        private GlobalVars m_gblvar;

        /// <summary>
        /// Passed to Custom.GetAllSegmentsAllowed on load, so it has to be set before the form is
        /// shown.
        /// </summary>
        public GlobalVars gblvar
        {
            get { return m_gblvar; }
            set { m_gblvar = value; }
        }

        #endregion

        #region "======  F o r m   E v e n t   H a n d e l i n g  ======"

        public frmMaster(eMasterData MasterData)
        {
            InitializeComponent();
            this.MasterData = MasterData;
        }

        /// <summary>
        /// Each case casts the selected combo item back to clsValDescPair. If a combo has no
        /// selection, the cast gives null, the .Value access throws, the error is logged and
        /// DataSave is not raised.
        /// </summary>
        private void btnSave_Click(object sender, System.EventArgs e)
        {
            try
            {
                MasterRequest MasterData = new MasterRequest();
                // The switch reads the field this.MasterData. The local MasterData declared above
                // is the outgoing request and hides the field inside this method.
                switch (this.MasterData)
                {
                    case eMasterData.MemberMaster:
                        MasterData.Code = xtbExchMemberID.Text;
                        MasterData.Name = xtbExchMemberName.Text;
                        MasterData.Seg = (ExchSegment)((clsValDescPair)this.cmbExchMemberSeg.SelectedItem).Value;
                        MasterData.Status = (int)(eClientStatus)((clsValDescPair)this.cmbExchMemberStatus.SelectedItem).Value;
                        break;
                    case eMasterData.SegWiseHoliday:
                        MasterData.Seg = (ExchSegment)((clsValDescPair)this.cmbHolidaySeg.SelectedItem).Value;
                        MasterData.Status = (int)(eClientStatus)((clsValDescPair)this.cboHolidayStatus.SelectedItem).Value;
                        MasterData.Desc = xtbHolidayDesc.Text;
                        // The holiday date is sent as the integer that mdlCommon.D2N makes from
                        // the picker's DateTime.
                        MasterData.iDate = (int)mdlCommon.D2N(this.deHolidateDate.DateTime);
                        break;

                    case eMasterData.TenderSymbol:
                        MasterData.Seg = (ExchSegment)((clsValDescPair)this.cmbTenderSeg.SelectedItem).Value;
                        MasterData.Status = (int)(eClientStatus)((clsValDescPair)this.cmbTenderStatus.SelectedItem).Value;
                        MasterData.Name = xtbTenderSymbol.Text;
                        MasterData.TenderType = (eTenderType)((clsValDescPair)this.cmbTenderType.SelectedItem).Value;
                        MasterData.MgnRatePerc = mdlCommon.Conv2Sng(xtbTenderMgnRatePerc.Text);
                        MasterData.NoOfDays = mdlCommon.Conv2Int(xtbTenderNoOfDays.Text);
                        break;
                }
                // Every save is sent as an add, whatever kind of record it is.
                MasterData.AMDFlag = eAMDFlag.ADD;
                DataSave.Invoke(MasterData);
            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }



        /// <summary>
        /// The chosen panel moves to Top 10, the button panel goes 15 pixels below it, and the form
        /// height adds 50. Example: the member panel (height 70) gives iPnlHeight 80, pnlBtn.Top 95
        /// and Height 95 + 36 + 50 = 181. With no matching case, iPnlHeight stays 10 and pnlBtn.Top
        /// is 25.
        /// </summary>
        private void frmMaster_Load(object sender, System.EventArgs e)
        {
            try
            {
                int iPnlHeight = 10;
                switch (this.MasterData)
                {
                    case eMasterData.MemberMaster:
                        this.pnlMember.Top = 10;
                        this.pnlMember.Visible = true;
                        this.cmbExchMemberSeg.Properties.Items.AddRange(Custom.GetAllSegmentsAllowed(gblvar));
                        // Each item pairs the enum value with its name. btnSave_Click depends on
                        // this when it casts SelectedItem back to clsValDescPair and reads Value.
                        foreach (Object eStatus in Enum.GetValues(typeof(eClientStatus)))
                        {
                            cmbExchMemberStatus.Properties.Items.Add(new clsValDescPair(eStatus, eStatus.ToString()));
                        }
                        iPnlHeight = this.pnlMember.Height + this.pnlMember.Top;
                        break;

                    case eMasterData.SegWiseHoliday:
                        this.pnlHoliday.Top = 10;
                        this.pnlHoliday.Visible = true;
                        this.cmbHolidaySeg.Properties.Items.AddRange(Custom.GetAllSegmentsAllowed(gblvar));
                        foreach (Object eStatus in Enum.GetValues(typeof(eClientStatus)))
                        {
                            cboHolidayStatus.Properties.Items.Add(new clsValDescPair(eStatus, eStatus.ToString()));
                        }
                        iPnlHeight = this.pnlHoliday.Height + this.pnlHoliday.Top;
                        break;

                    case eMasterData.TenderSymbol:
                        this.pnlTender.Top = 10;
                        this.pnlTender.Visible = true;
                        this.cmbTenderSeg.Properties.Items.AddRange(Custom.GetAllSegmentsAllowed(gblvar));
                        foreach (Object eStatus in Enum.GetValues(typeof(eClientStatus)))
                        {
                            cmbTenderStatus.Properties.Items.Add(new clsValDescPair(eStatus, eStatus.ToString()));

                        }
                        // cmbTenderType is a plain WinForms ComboBox, so its items go into Items,
                        // not Properties.Items as for the DevExpress editors.
                        foreach (Object eType in Enum.GetValues(typeof(eTenderType)))
                        {
                            cmbTenderType.Items.Add(new clsValDescPair(eType, eType.ToString()));
                        }
                        iPnlHeight = this.pnlTender.Height + this.pnlTender.Top;
                        break;
                }
                pnlBtn.Top = iPnlHeight + 15;
                this.Height = pnlBtn.Top + pnlBtn.Height + 50;
                this.Refresh();
            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }


        /// <summary>
        /// Raises the Browse request before the modal ShowDialog call. ReqData1 is attached so that
        /// a row picked in the dialog leads back into this form.
        /// </summary>
        private void btnBrowse_Click(object sender, System.EventArgs e)
        {
            try
            {
                if (m_ofrmBrowse == null || m_ofrmBrowse.IsDisposed)
                    m_ofrmBrowse = new frmMasterData(MasterData);

                // Gives the dialog this form's caption.
                m_ofrmBrowse.Title = this.Text;

                MasterRequest _MasterRequest = new MasterRequest();
                _MasterRequest.AMDFlag = eAMDFlag.Browse;

                DataReq(_MasterRequest);
                m_ofrmBrowse.DataReq += new DgDataReq1(ReqData1);
                m_ofrmBrowse.ShowDialog();
            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Hiding the dialog first matters. With it invisible, the BrowseData reply that reaches
        /// PopulateData fills this form's fields instead of going to the dialog. The picked code
        /// goes into the member ID box and then into the request.
        /// </summary>
        private void ReqData1(String sClientCode, String sExchName)
        {
            m_ofrmBrowse.Visible = false;
            this.xtbExchMemberID.Text = sClientCode;
            MasterRequest _MasterRequest = new MasterRequest();
            _MasterRequest.AMDFlag = eAMDFlag.BrowseData;
            _MasterRequest.Code = xtbExchMemberID.Text;
            _MasterRequest.Name = sExchName;
            DataReq(_MasterRequest);
        }




        #endregion


        #region "======  M e t h o d s  ======"


        /// <summary>
        /// Runs on any thread; a call off the UI thread invokes itself again on it. Rows go to the
        /// browse dialog only when the table is non-empty and the dialog exists and is visible;
        /// otherwise they are dropped.
        /// </summary>
        public void PopulateDataBrowse(DataTable dt)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    dg_PopulateDataBrowse objdg_PopulateDataBrowse = new dg_PopulateDataBrowse(PopulateDataBrowse);
                    this.Invoke(objdg_PopulateDataBrowse, new Object[] { dt });

                }
                else
                {
                    if (!(dt == null) && dt.Rows.Count > 0)
                    {
                        if (!(this.m_ofrmBrowse == null))
                        {
                            if (this.m_ofrmBrowse.Visible)
                            {
                                m_ofrmBrowse.PopulateData(dt);
                            }
                        }

                    }


                }
            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }

        }


        /// <summary>
        /// If the browse dialog is visible, the rows go to it and nothing here changes. Otherwise
        /// only the first row fills the member fields. DataTable matches column names without
        /// regard to case, which is why "seg" and "seG" reach the same column.
        /// </summary>
        public void PopulateData(DataTable dt)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    dg_PopulateData objdg_PopulateData = new dg_PopulateData(PopulateData);
                    this.Invoke(objdg_PopulateData, new Object[] { dt });

                }
                else
                {
                    if (!(dt == null) && dt.Rows.Count > 0)
                    {
                        Boolean ShowMsg = true;
                        if (!(this.m_ofrmBrowse == null))
                        {
                            if (this.m_ofrmBrowse.Visible)
                            {
                                m_ofrmBrowse.PopulateData(dt);
                                ShowMsg = false;
                            }
                        }

                        if (ShowMsg)
                        {

                            // RegionCode is read first and TMCODE after it, so TMCODE wins when
                            // both exist. Likewise Name overrides ClientName.
                            if (dt.Columns.IndexOf("RegionCode") != -1)
                            {
                                xtbExchMemberID.Text = mdlCommon.Conv2Str(dt.Rows[0]["RegionCode"]);
                            }

                            if (dt.Columns.IndexOf("TMCODE") != -1)
                            {
                                xtbExchMemberID.Text = mdlCommon.Conv2Str(dt.Rows[0]["TMCODE"]);
                            }

                            if (dt.Columns.IndexOf("ClientName") != -1)
                            {
                                xtbExchMemberName.Text = mdlCommon.Conv2Str(dt.Rows[0]["ClientName"]);
                            }
                            if (dt.Columns.IndexOf("Name") != -1)
                            {
                                xtbExchMemberName.Text = mdlCommon.Conv2Str(dt.Rows[0]["Name"]);
                            }
                            if (dt.Columns.IndexOf("seg") != -1)
                            {
                                ExchSegment eSelectedSegment = (ExchSegment)(mdlCommon.Conv2Int(dt.Rows[0]["seG"].ToString()));
                                // The list holds clsValDescPair items, not strings, so the loop
                                // below does the actual selection. It strips spaces from each
                                // item's text and checks whether it contains the enum name, so an
                                // item shown as "X Y" matches the name "XY". There is no break, so
                                // the last matching index is kept.
                                this.cmbExchMemberSeg.SelectedItem = eSelectedSegment.ToString();

                                for (int i = 0; i <= cmbExchMemberSeg.Properties.Items.Count - 1; i++)
                                {
                                    if (cmbExchMemberSeg.Properties.Items[i].ToString().Replace(" ", "").Contains(eSelectedSegment.ToString()))
                                        this.cmbExchMemberSeg.SelectedIndex = i;
                                }


                            }
                            if (dt.Columns.IndexOf("status") != -1)
                            {
                                // Same pattern as the segment: the stored integer becomes an
                                // eClientStatus, and its name is matched against the status items.
                                eClientStatus eSelectedStatus = (eClientStatus)(mdlCommon.Conv2Int(dt.Rows[0]["status"].ToString()));
                                this.cmbExchMemberStatus.SelectedItem = eSelectedStatus.ToString();
                                for (int i = 0; i <= cmbExchMemberStatus.Properties.Items.Count - 1; i++)
                                {
                                    if (cmbExchMemberStatus.Properties.Items[i].ToString().Replace(" ", "").Contains(eSelectedStatus.ToString()))
                                        this.cmbExchMemberStatus.SelectedIndex = i;
                                }
                            }

                        }

                    }


                }
            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }



        /// <summary>
        /// Marshals onto the UI thread like the Populate methods. After the message box it clears
        /// the member and tender text boxes and the member combos. The holiday fields and the
        /// tender combos keep their values.
        /// </summary>
        public void ShowErrMsg(String sErrMsg)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    dg_ShowErrMsg objdg_ShowErrMsg = new dg_ShowErrMsg(ShowErrMsg);
                    this.Invoke(objdg_ShowErrMsg, new Object[] { sErrMsg });

                }
                else
                {
                    System.Windows.Forms.MessageBox.Show(sErrMsg);
                    xtbExchMemberID.Text = "";
                    xtbExchMemberName.Text = "";
                    xtbTenderMgnRatePerc.Text = "";
                    xtbTenderNoOfDays.Text = "";
                    xtbTenderSymbol.Text = "";
                    cmbExchMemberSeg.SelectedIndex = -1;
                    cmbExchMemberStatus.SelectedIndex = -1;
                }
            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }
        #endregion


        #region Delegates

        /// <summary>
        /// These signatures match the three public methods, so each can pass itself to
        /// Control.Invoke when called off the UI thread.
        /// </summary>
        delegate void dg_PopulateData(DataTable dt);
        delegate void dg_PopulateDataBrowse(DataTable dt);
        delegate void dg_ShowErrMsg(String sErrMsg);
        #endregion
    }
}
