// Example client of the xHawkeyeClientUtil forms. The client program that hosts them is not in the repo;
// this one does what the forms ask of their host: it sets gblvar, answers each DataReq with PopulateData
// (rows it makes itself, where the real client would pass on the server's reply) and writes out the
// request each Save hands back. With --once it fills both forms, presses their buttons, prints what went
// back and forth and exits.
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using xHawkeyeClientUtil;
using xHawkEyeStructures;
using static xHawkEyeStructures.mdlStructures;
using ExchSegment = xHawkEyeStructures.Custom.ExchSegment;

namespace ClientUtilExample
{
	static class Program
	{
		[STAThread]
		static void Main(string[] args)
		{
			Application.EnableVisualStyles();
			Application.Run(new frmExample(Array.IndexOf(args, "--once") >= 0));
		}
	}

	class frmExample : Form
	{
		private TextBox txtLog = new TextBox();
		private mdlCommon.GlobalVars gblvar = new mdlCommon.GlobalVars();
		private frmMaster m_frmMaster;
		private frmClientMaster m_frmClientMaster;
		private bool m_bOnce;

		public frmExample(bool bOnce)
		{
			m_bOnce = bOnce;
			Text = "xHawkeyeClientUtil example";
			ClientSize = new Size(640, 420);
			Button btnMaster = new Button() { Text = "Member Master", Dock = DockStyle.Top };
			Button btnClientMaster = new Button() { Text = "Client Master", Dock = DockStyle.Top };
			btnMaster.Click += (s, e) => OpenMaster();
			btnClientMaster.Click += (s, e) => OpenClientMaster();
			txtLog.Multiline = true;
			txtLog.ReadOnly = true;
			txtLog.ScrollBars = ScrollBars.Vertical;
			txtLog.Dock = DockStyle.Fill;
			Controls.Add(txtLog);
			Controls.Add(btnClientMaster);
			Controls.Add(btnMaster);
			// The segments this user may view (a bit per ExchSegment), as the login would set them.
			gblvar.Seg4Viewing = (1 << (int)ExchSegment.NSECash) | (1 << (int)ExchSegment.NSEFO) | (1 << (int)ExchSegment.MCXComm);
			if (m_bOnce)
				Shown += (s, e) => BeginInvoke(new Action(RunOnce));
		}

		private void Log(string sMsg)
		{
			txtLog.AppendText(sMsg + Environment.NewLine);
			Console.WriteLine(sMsg);
		}

		private void OpenMaster()
		{
			m_frmMaster = new frmMaster(eMasterData.MemberMaster);
			m_frmMaster.gblvar = gblvar;
			m_frmMaster.DataReq += Master_DataReq;
			m_frmMaster.DataSave += Master_DataSave;
			m_frmMaster.Show(this);
		}

		private void OpenClientMaster()
		{
			m_frmClientMaster = new frmClientMaster();
			m_frmClientMaster.gblvar = gblvar;
			m_frmClientMaster.DataReq += Client_DataReq;
			m_frmClientMaster.DataSave += Client_DataSave;
			m_frmClientMaster.Show(this);
		}

		// The real client sends each request to the server and hands the reply to the form when it
		// arrives; BeginInvoke stands for that later arrival.
		private void Master_DataReq(MasterRequest stReq)
		{
			Log("frmMaster DataReq: AMDFlag=" + stReq.AMDFlag + " Code=" + stReq.Code);
			DataTable dt = new DataTable();
			dt.Columns.Add("TMCODE");
			dt.Columns.Add("Name");
			dt.Columns.Add("seg", typeof(int));
			dt.Columns.Add("status", typeof(int));
			dt.Rows.Add("TM01", "First Member", (int)ExchSegment.NSECash, (int)eClientStatus.Active);
			dt.Rows.Add("TM02", "Second Member", (int)ExchSegment.NSEFO, (int)eClientStatus.Inactive);
			if (stReq.AMDFlag == eAMDFlag.Browse)
				BeginInvoke(new Action(() => m_frmMaster.PopulateDataBrowse(dt)));
			else
				BeginInvoke(new Action(() => m_frmMaster.PopulateData(dt.Select("TMCODE = '" + stReq.Code.Replace("'", "''") + "'").CopyToDataTable())));
		}

		private void Master_DataSave(MasterRequest stReq)
		{
			Log("frmMaster DataSave: Code=" + stReq.Code + " Name=" + stReq.Name + " Seg=" + stReq.Seg + " Status=" + (eClientStatus)stReq.Status + " AMDFlag=" + stReq.AMDFlag);
		}

		private void Client_DataReq(ClientMasterRequest stReq)
		{
			Log("frmClientMaster DataReq: AMDFlag=" + stReq.AMDFlag + " ClientCode=" + stReq.ClientCode);
			DataTable dt = new DataTable();
			if (stReq.AMDFlag == eAMDFlag.FillPart1)
			{
				// The client list for the browse window.
				dt.Columns.Add("ClientCode");
				dt.Columns.Add("ClientName");
				dt.Columns.Add("ExchName");
				dt.Rows.Add("C001", "First Client", "NSE Cash");
				dt.Rows.Add("C002", "Second Client", "NSE Derivatives");
				BeginInvoke(new Action(() => m_frmClientMaster.PopulateData(dt)));
			}
			else if (stReq.AMDFlag == eAMDFlag.FillPart)
			{
				// One client's details, with its advanced settings and SPAN limits.
				dt.Columns.Add("RegionCode");
				dt.Columns.Add("ClientName");
				dt.Columns.Add("BranchCode");
				dt.Columns.Add("seg", typeof(int));
				dt.Columns.Add("status", typeof(int));
				dt.Columns.Add("ClientType");
				dt.Columns.Add("CrossMargin", typeof(short));
				dt.Columns.Add("InterestRate", typeof(float));
				dt.Rows.Add(stReq.ClientCode, "First Client", "HO", (int)ExchSegment.NSEFO, (int)eClientStatus.Active, "TM", 1, 12.5f);
				DataTable dtSPAN = new DataTable();
				dtSPAN.Columns.Add("Seg");
				dtSPAN.Columns.Add("SPANLimit", typeof(double));
				dtSPAN.Rows.Add("NSEFO", 500000.0);
				BeginInvoke(new Action(() => { m_frmClientMaster.PopulateData(dt); m_frmClientMaster.PopulateDataSPAN(dtSPAN); }));
			}
		}

		private void Client_DataSave(ClientMasterRequest stReq, AdvClientMasterRequest oAdvReq, DataTable dtSPAN, DataTable dtExposure, DataTable dtMTM, DataTable dtPositionLimit, DataTable dtCMTMLink)
		{
			Log("frmClientMaster DataSave: ClientCode=" + stReq.ClientCode + " ClientName=" + stReq.ClientName + " BranchCode=" + stReq.BranchCode + " Seg=" + stReq.Seg + " Status=" + stReq.Status + " ClientType=" + stReq.ClientType + " AMDFlag=" + stReq.AMDFlag);
			Log("  advanced: ClientCode=" + oAdvReq.ClientCode.Trim() + " CrossMargin=" + oAdvReq.CrossMargin + " InterestRate=" + oAdvReq.InterestRate + "; SPAN rows=" + dtSPAN.Rows.Count + " CM-TM link rows=" + dtCMTMLink.Rows.Count);
		}

		private static Control Find(Form frm, string sName)
		{
			return frm.Controls.Find(sName, true)[0];
		}

		// What a user would do: fill the member form and save it; open the client list and close it;
		// type a client code and leave the box (the form asks for the client); look at its advanced settings;
		// save the client.
		private void RunOnce()
		{
			try
			{
				OpenMaster();
				Find(m_frmMaster, "xtbExchMemberID").Text = "TM03";
				Find(m_frmMaster, "xtbExchMemberName").Text = "Third Member";
				((ComboBox)Find(m_frmMaster, "cmbExchMemberSeg")).SelectedIndex = 1;
				((ComboBox)Find(m_frmMaster, "cmbExchMemberStatus")).SelectedIndex = 1;
				((Button)Find(m_frmMaster, "btnSave")).PerformClick();
				m_frmMaster.Close();

				OpenClientMaster();
				// The browse window is modal: close it once the list has reached it.
				BeginInvoke(new Action(() => BeginInvoke(new Action(CloseBrowse))));
				((Button)Find(m_frmClientMaster, "btnBrowse")).PerformClick();

				Control txtClientCd = Find(m_frmClientMaster, "txtClientCd");
				txtClientCd.Text = "C001";
				txtClientCd.Focus();
				Find(m_frmClientMaster, "txtClientName").Focus();
				Application.DoEvents();
				((ComboBox)Find(m_frmClientMaster, "cmbExchName")).SelectedIndex = 1;
				((ComboBox)Find(m_frmClientMaster, "cmbStatus")).SelectedIndex = 1;
				// The advanced window is modal too: press its OK once it shows the client's settings.
				BeginInvoke(new Action(() => BeginInvoke(new Action(CloseAdvanced))));
				((Button)Find(m_frmClientMaster, "btnAdvSettings")).PerformClick();
				((Button)Find(m_frmClientMaster, "btnSave")).PerformClick();
			}
			catch (Exception ex)
			{
				Log(ex.ToString());
			}
			Close();
		}

		private void CloseAdvanced()
		{
			foreach (Form frm in Application.OpenForms)
			{
				if (frm is frmAdvClientMaster)
				{
					Log("advanced window: " + frm.Text + ", Cross Margin " + (((CheckBox)Find(frm, "chkCrossMargin")).Checked ? "on" : "off"));
					((Button)Find(frm, "btnOK")).PerformClick();
					return;
				}
			}
		}

		private void CloseBrowse()
		{
			foreach (Form frm in Application.OpenForms)
			{
				if (frm is frmMasterData)
				{
					Log("browse window: " + ((DataTable)((DevExpress.XtraGrid.GridControl)Find(frm, "GridControl1")).DataSource).Rows.Count + " clients listed");
					frm.Close();
					return;
				}
			}
		}
	}
}
