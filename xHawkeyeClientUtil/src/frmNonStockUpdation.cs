/*
 * Shows non-cash holdings in an editable grid and passes load and save requests out through two
 * events. The Refresh button raises DataNonCashReq with no arguments. The public PopulateData
 * method moves onto the UI thread, binds a table and rebuilds its columns. The Update button
 * passes the bound table to DataNonCashUpdate. Both events subscribe without locks by retrying a
 * compare-and-swap on their backing delegate field.
 */
using DevExpress.XtraEditors;
using ClassLibrary;
using System.Windows.Forms;
using xHawkEyeStructures;
using System;
using DevExpress.XtraGrid;
using mdlCommon = ClassLibrary.mdlCommon;

namespace xHawkeyeClientUtil
{
	/// <summary>
	/// Editable grid of non-cash holdings. Refresh asks DataNonCashReq subscribers for data, and
	/// Update hands the edited table to DataNonCashUpdate subscribers.
	/// </summary>
	public class frmNonStockUpdation : XtraForm
	{
		/// <summary>
		/// Backing delegates for the two events, null until a handler is added. The button handlers
		/// call them directly, not through the event.
		/// </summary>
		private DgDataNonCashReq m_dgDataNonCashReq;
		private DgDataNonCashUpdate m_dgDataNonCashUpdate;
		
		public event DgDataNonCashReq DataNonCashReq
		{
			add
			{
				// Same retry loop as the other event. The swap only lands if no other thread
				// changed the field in between.
				DgDataNonCashReq dgSeen = this.m_dgDataNonCashReq;
				DgDataNonCashReq dgExpected;
				do
				{
					dgExpected = dgSeen;
					DgDataNonCashReq dgNew = (DgDataNonCashReq)System.Delegate.Combine(dgExpected, value);
					dgSeen = System.Threading.Interlocked.CompareExchange<DgDataNonCashReq>(ref this.m_dgDataNonCashReq, dgNew, dgExpected);
				}
				while (dgSeen != dgExpected);
			}
			// Removing a handler that was never added leaves the list unchanged, because
			// Delegate.Remove returns the source. Removing the last handler sets the field back to
			// null.
			remove
			{
				DgDataNonCashReq dgSeen = this.m_dgDataNonCashReq;
				DgDataNonCashReq dgExpected;
				do
				{
					dgExpected = dgSeen;
					DgDataNonCashReq dgNew = (DgDataNonCashReq)System.Delegate.Remove(dgExpected, value);
					dgSeen = System.Threading.Interlocked.CompareExchange<DgDataNonCashReq>(ref this.m_dgDataNonCashReq, dgNew, dgExpected);
				}
				while (dgSeen != dgExpected);
			}
		}

		public event DgDataNonCashUpdate DataNonCashUpdate
		{
			add
			{
				DgDataNonCashUpdate dgSeen = this.m_dgDataNonCashUpdate;
				DgDataNonCashUpdate dgExpected;
				do
				{
					dgExpected = dgSeen;
					DgDataNonCashUpdate dgNew = (DgDataNonCashUpdate)System.Delegate.Combine(dgExpected, value);
					dgSeen = System.Threading.Interlocked.CompareExchange<DgDataNonCashUpdate>(ref this.m_dgDataNonCashUpdate, dgNew, dgExpected);
				}
				while (dgSeen != dgExpected);
			}
			remove
			{
				DgDataNonCashUpdate dgSeen = this.m_dgDataNonCashUpdate;
				DgDataNonCashUpdate dgExpected;
				do
				{
					dgExpected = dgSeen;
					DgDataNonCashUpdate dgNew = (DgDataNonCashUpdate)System.Delegate.Remove(dgExpected, value);
					dgSeen = System.Threading.Interlocked.CompareExchange<DgDataNonCashUpdate>(ref this.m_dgDataNonCashUpdate, dgNew, dgExpected);
				}
				while (dgSeen != dgExpected);
			}
		}

		private string m_sLoginID;
		private System.Timers.Timer m_objTimer;
		private bool m_bAutoRefresh = false;
		
		private string m_sTitle = "";
		private xHawkEyeStructures.mdlStructures.eReportViewType m_ReportView;
		private xHawkEyeStructures.mdlStructures.MessageCodes m_MsgCode;
		private xHawkEyeStructures.mdlStructures.eMasterData m_MasterData;

        public string Title
        {
            get { return m_sTitle; }
            // Keeps the window caption in step with Title.
            set { m_sTitle = value; this.Text = value; }
        }

        public xHawkEyeStructures.mdlStructures.eMasterData MasterData
        {
            get { return m_MasterData; }
            set { m_MasterData = value; }
        }
		
		private System.ComponentModel.IContainer components = null;
        internal DevExpress.XtraGrid.GridControl GridControl1;
        internal DevExpress.XtraGrid.Views.Grid.GridView GridView1;

		public frmNonStockUpdation()
		{
			this.InitializeComponent();
		}
        internal DevExpress.XtraEditors.SimpleButton btnRefresh;
        internal DevExpress.XtraEditors.SimpleButton btnUpdate;

        private string m_sClientCode = "";
        public string ClientCode
        {
            get { return m_sClientCode; }
            set { m_sClientCode = value; }
        }

        private void btnUpdate_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The bound table itself is passed, edits included. Before any PopulateData the
				// source is null, and the subscriber receives null.
				System.Data.DataTable dt = (System.Data.DataTable)this.GridControl1.DataSource;
				// With no DataNonCashUpdate subscriber this field is null, so the call throws
				// NullReferenceException, which the catch below logs.
				this.m_dgDataNonCashUpdate(dt);
			}
			catch (System.Exception ex)
			{
				mdlCommon.ErrorLog(ex);
			}
		}

		private void frmNonStockUpdation_Load(object sender, System.EventArgs e)
		{
		}

		private void btnRefresh_Click(object sender, System.EventArgs e)
		{
			// This handler has no try block, so anything the subscriber throws reaches the Windows
			// Forms message loop.
			this.m_dgDataNonCashReq();
		}

		public void PopulateData(System.Data.DataTable dt)
		{
			try
			{
				// Calls from a worker thread are re-run on the UI thread, and Invoke waits until
				// the grid is filled.
				if (this.InvokeRequired)
				{
					// The delegate points back at this same method, so the re-run finds
					// InvokeRequired false and takes the else branch on the UI thread.
					dg_PopulateData dgPopulate = new dg_PopulateData(this.PopulateData);
					this.Invoke(dgPopulate, new object[] { dt });
				}
				else
				{
					this.GridControl1.DataSource = dt;
					// Columns are rebuilt from the table on every load, so edit permissions have
					// to be reapplied each time.
					this.GridView1.PopulateColumns();

					// Field names are upper-cased before comparing, so a ClientCode column matches
					// whatever its case and is made read-only. Other columns the loop reaches are
					// set editable.
					for (int i = 0; i < this.GridView1.Columns.Count - 1; i++)
						this.GridView1.Columns[i].OptionsColumn.AllowEdit = this.GridView1.Columns[i].FieldName.ToUpper() != "CLIENTCODE";
				}
			}
			catch (System.Exception ex)
			{
				// Failures in binding or in Invoke are logged and not rethrown, so the caller gets
				// no sign that the grid was not filled.
				mdlCommon.ErrorLog(ex);
			}
		}
		/// <summary>
		/// InitializeComponent never assigns components, so the null check skips it, and
		/// base.Dispose releases the controls added to Controls.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		/// <summary>
		/// Lays out a fixed 650x365 window. The grid starts at y 34, leaving room for Update and
		/// Refresh at the top right. The grid is not docked, so it keeps its 650x331 size when the
		/// window is resized.
		/// </summary>
		private void InitializeComponent()
		{
			this.GridControl1 = new DevExpress.XtraGrid.GridControl();
            this.GridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.btnRefresh = new DevExpress.XtraEditors.SimpleButton();
            this.btnUpdate = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // GridControl1
            // 
            this.GridControl1.Location = new System.Drawing.Point(0, 34);
            this.GridControl1.MainView = this.GridView1;
            this.GridControl1.Name = "GridControl1";
            this.GridControl1.Size = new System.Drawing.Size(650, 331);
            this.GridControl1.TabIndex = 1;
            this.GridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.GridView1});
            // 
            // GridView1
            // 
            this.GridView1.GridControl = this.GridControl1;
            this.GridView1.Name = "GridView1";
            // 
            // btnRefresh
            // 
            this.btnRefresh.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btnRefresh.Appearance.Options.UseFont = true;
            this.btnRefresh.Location = new System.Drawing.Point(580, 5);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(58, 23);
            this.btnRefresh.TabIndex = 42;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnUpdate
            // 
            this.btnUpdate.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btnUpdate.Appearance.Options.UseFont = true;
            this.btnUpdate.Location = new System.Drawing.Point(516, 6);
            this.btnUpdate.Name = "btnUpdate";
            this.btnUpdate.Size = new System.Drawing.Size(58, 23);
            this.btnUpdate.TabIndex = 41;
            this.btnUpdate.Text = "Update";
            this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
            // 
            // frmNonStockUpdation
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(650, 365);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnUpdate);
            this.Controls.Add(this.GridControl1);
            this.Name = "frmNonStockUpdation";
            this.Text = "Master";
            this.Load += new System.EventHandler(this.frmNonStockUpdation_Load);
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).EndInit();
            this.ResumeLayout(false);

		}
		
		/// <summary>
		/// Matches PopulateData's signature, so Control.Invoke can call it back with the table as
		/// its one argument.
		/// </summary>
		private delegate void dg_PopulateData(System.Data.DataTable dt);
	}
}
