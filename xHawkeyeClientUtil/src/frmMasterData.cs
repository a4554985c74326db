/*
 * Shows a table of master records in a read-only, filterable DevExpress grid. On double-click it
 * sends the focused row's key values to DataReq subscribers and closes. The eMasterData value
 * given to the constructor decides which two columns are read. PopulateData can be called from any
 * thread because it moves itself onto the UI thread before binding.
 */
using System.Windows.Forms;
using ClassLibrary;
using DevExpress.Data.Filtering;
using System;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;


namespace xHawkeyeClientUtil
{
	public class frmMasterData : DevExpress.XtraEditors.XtraForm
	{
		private DgDataReq1 m_dgDataReq;
		
		/// <summary>
		/// Both accessors use a compare-exchange retry loop, so two threads subscribing or
		/// unsubscribing at once cannot overwrite each other's change.
		/// </summary>
		public event DgDataReq1 DataReq
		{
			add
			{
				DgDataReq1 dgSeen = this.m_dgDataReq;
				DgDataReq1 dgExpected;
				do
				{
					dgExpected = dgSeen;
					DgDataReq1 dgNew = (DgDataReq1)System.Delegate.Combine(dgExpected, value);
					// CompareExchange returns the value it actually found. If that differs from
					// dgExpected, another thread changed the field in between, and the loop
					// rebuilds the delegate from that newer value.
					dgSeen = System.Threading.Interlocked.CompareExchange<DgDataReq1>(ref this.m_dgDataReq, dgNew, dgExpected);
				}
				while (dgSeen != dgExpected);
			}
			remove
			{
				DgDataReq1 dgSeen = this.m_dgDataReq;
				DgDataReq1 dgExpected;
				do
				{
					dgExpected = dgSeen;
					DgDataReq1 dgNew = (DgDataReq1)System.Delegate.Remove(dgExpected, value);
					dgSeen = System.Threading.Interlocked.CompareExchange<DgDataReq1>(ref this.m_dgDataReq, dgNew, dgExpected);
				}
				while (dgSeen != dgExpected);
			}
		}
		
		private string m_Title = "";
		public string Title
		{
			get
			{
				return this.m_Title;
			}
			set
			{
				this.m_Title = value;
				// Writing base.Text keeps the window caption in step with the stored title.
				base.Text = value;
			}
		}

        /// <summary>
        /// This selects which branch of the double-click handler runs. A value matching no branch
        /// makes double-click do nothing.
        /// </summary>
        private xHawkEyeStructures.mdlStructures.eMasterData m_MasterData;
        public xHawkEyeStructures.mdlStructures.eMasterData MasterData
        {
            get { return m_MasterData; }
            set { m_MasterData = value; }
        }
		
		private System.ComponentModel.IContainer components = null;
        internal DevExpress.XtraGrid.GridControl GridControl1;
        internal DevExpress.XtraGrid.Views.Grid.GridView GridView1;

		public frmMasterData(xHawkEyeStructures.mdlStructures.eMasterData MasterData)
		{
			this.InitializeComponent();
			m_MasterData = MasterData;
		}

		private void GridControl1_DoubleClick(object sender, System.EventArgs e)
		{
			try
			{
				string clientstkcd;
				string sExchName;
				// Each branch reads its columns from the focused row. A column missing from the
				// bound table throws, and the catch below handles it.
				if (this.MasterData == xHawkEyeStructures.mdlStructures.eMasterData.ContractMaster)
				{
					clientstkcd = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["Clientcode"].ToString();
					sExchName = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["ExchName"].ToString();
					this.m_dgDataReq(clientstkcd, sExchName);
					base.Close();
				}
				else if (this.MasterData == xHawkEyeStructures.mdlStructures.eMasterData.TerminalMaster)
				{
					clientstkcd = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["Tmcode"].ToString();
					sExchName = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["segment"].ToString();
					// This turns the segment name into its enum value as a string. For example, a
					// cell equal to the name of a member whose value is 2 is sent as "2". If no
					// member name matches, the text is passed on unchanged.
					foreach (xHawkEyeStructures.Custom.ExchSegment eSeg in System.Enum.GetValues(typeof(xHawkEyeStructures.Custom.ExchSegment)))
					{
						if (eSeg.ToString() == sExchName)
						{
							sExchName = ((int)eSeg).ToString();
						}
					}
					this.m_dgDataReq(clientstkcd, sExchName);
					base.Close();
				}
				else if (this.MasterData == xHawkEyeStructures.mdlStructures.eMasterData.BlackList)
				{
					string sSrno = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["Srno"].ToString();
					// Blacklist rows have a single key, so the second argument is an empty string.
					this.m_dgDataReq(sSrno, "");
					base.Close();
				}
				else if (this.MasterData == xHawkEyeStructures.mdlStructures.eMasterData.Brokerage)
				{
					clientstkcd = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["Symbol"].ToString();
					sExchName = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["segment"].ToString();
					foreach (xHawkEyeStructures.Custom.ExchSegment eSeg in System.Enum.GetValues(typeof(xHawkEyeStructures.Custom.ExchSegment)))
					{
						if (eSeg.ToString() == sExchName)
						{
							sExchName = ((int)eSeg).ToString();
						}
					}
					this.m_dgDataReq(clientstkcd, sExchName);
					base.Close();
				}
				else if (this.MasterData == xHawkEyeStructures.mdlStructures.eMasterData.HoldayMaster)
				{
					clientstkcd = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["Date"].ToString();
					sExchName = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["segment"].ToString();
					foreach (xHawkEyeStructures.Custom.ExchSegment eSeg in System.Enum.GetValues(typeof(xHawkEyeStructures.Custom.ExchSegment)))
					{
						if (eSeg.ToString() == sExchName)
						{
							sExchName = ((int)eSeg).ToString();
						}
					}
					this.m_dgDataReq(clientstkcd, sExchName);
					base.Close();
				}
			}
			catch (System.Exception ex)
			{
				// Any exception, including one from calling the handler when none is subscribed,
				// is logged here. Close is skipped, so the form stays open.
				mdlCommon.ErrorLog(ex);
			}
		}

		private void GridControl1_Click(object sender, System.EventArgs e)
		{
		}

		public void PopulateData(System.Data.DataTable dt)
		{
			try
			{
				// Invoke blocks until the UI thread has rerun this method with the same table.
				if (this.InvokeRequired)
				{
					dg_PopulateData dgPopulate = new dg_PopulateData(this.PopulateData);
					this.Invoke(dgPopulate, new object[] { dt });
				}
				else
				{
					this.GridControl1.DataSource = dt;
					// PopulateColumns rebuilds the columns from the new table's schema. The
					// read-only loop below must run after it, or the new columns would stay
					// editable.
					this.GridView1.PopulateColumns();
					this.GridView1.ActiveFilterEnabled = true;
					this.GridView1.OptionsCustomization.AllowFilter = true;
					this.GridView1.OptionsFilter.AllowFilterEditor = true;
					this.GridView1.OptionsView.HeaderFilterButtonShowMode = DevExpress.XtraEditors.Controls.FilterButtonShowMode.Default;
					this.GridView1.OptionsView.ShowAutoFilterRow = true;
					// Every cell is locked against editing, while filtering and the auto-filter
					// row stay available.
					for (int i = 0; i < this.GridView1.Columns.Count; i++)
					{
					    this.GridView1.Columns[i].OptionsColumn.AllowEdit = false;
					}
				}
			}
			catch (System.Exception ex)
			{
				mdlCommon.ErrorLog(ex);
			}
		}
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		private void InitializeComponent()
		{
			this.GridControl1 = new DevExpress.XtraGrid.GridControl();
            this.GridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // GridControl1
            // 
            this.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GridControl1.Location = new System.Drawing.Point(0, 0);
            this.GridControl1.MainView = this.GridView1;
            this.GridControl1.Name = "GridControl1";
            this.GridControl1.Size = new System.Drawing.Size(650, 365);
            this.GridControl1.TabIndex = 1;
            this.GridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.GridView1});
            this.GridControl1.Click += new System.EventHandler(this.GridControl1_Click);
            this.GridControl1.DoubleClick += new System.EventHandler(this.GridControl1_DoubleClick);
            // 
            // GridView1
            // 
            this.GridView1.GridControl = this.GridControl1;
            this.GridView1.Name = "GridView1";
            // 
            // frmMasterData
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(650, 365);
            this.Controls.Add(this.GridControl1);
            this.Name = "frmMasterData";
            this.Text = "Master";
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).EndInit();
            this.ResumeLayout(false);

		}
		
		/// <summary>
		/// This is the delegate type used to marshal PopulateData onto the UI thread.
		/// </summary>
		private delegate void dg_PopulateData(System.Data.DataTable dt);
	}
}
