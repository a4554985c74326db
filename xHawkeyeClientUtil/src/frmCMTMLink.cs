/*
 * A dialog for keeping a table of TM code and name rows in a grid and returning it to its caller.
 * On load it binds the public dtCMTMLink table to the grid, or a new five-column table if that one
 * is null or empty. Add appends a row from the two text boxes to whatever table the grid is bound
 * to. PopulateData rebinds the grid to a table passed in from any thread. Close writes ClientCode
 * into the first row of dtCMTMLink and hides the form, so the caller reads the result afterwards.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ClassLibrary;
using DevExpress.XtraEditors;
using xHawkEyeStructures;

namespace xHawkeyeClientUtil
{

    public class frmCMTMLink : DevExpress.XtraEditors.XtraForm
    {

        /// <summary>
        /// Shared with the caller, who may set it before the form loads and read it after Close. An
        /// empty table set by the caller is replaced in Load, so the caller must read this field
        /// back rather than keep its own reference. Close updates this field even when PopulateData
        /// has bound the grid to a different table.
        /// </summary>
        public DataTable dtCMTMLink;

        private xHawkEyeStructures.mdlStructures.eMasterData m_MasterData;
        /// <summary>
        /// Has the same signature as PopulateData, so Invoke can call that method again on the UI
        /// thread.
        /// </summary>
        private delegate void dg_PopulateData(DataTable dt);
        private string m_Title = "";
        public string Title
        {
            get { return m_Title; }
            set
            {
                m_Title = value;
                // The window caption follows the title.
                this.Text = value;
            }
        }

        /// <summary>
        /// Set this before Close is clicked, because Close copies it into the table at that point.
        /// </summary>
        public string ClientCode = "";

        public event DgDataReq1 DataReq;

        internal DevExpress.XtraGrid.GridControl GridControl1;
        internal DevExpress.XtraGrid.Views.Grid.GridView GridView1;
        internal DevExpress.XtraEditors.GroupControl GroupControl1;
        internal DevExpress.XtraEditors.LabelControl lblClientCd;
        internal DevExpress.XtraEditors.TextEdit txtTMCode;
        internal DevExpress.XtraEditors.TextEdit txtTMName;
        internal DevExpress.XtraEditors.LabelControl lblTMName;
        internal DevExpress.XtraEditors.SimpleButton btnClose;
        internal DevExpress.XtraEditors.SimpleButton btnAdd;

        private System.ComponentModel.IContainer components = null;


        public xHawkEyeStructures.mdlStructures.eMasterData MasterData
        {
            get { return m_MasterData; }
            set { m_MasterData = value; }
        }


        public frmCMTMLink()
        {
            InitializeComponent();
        }

        private void btnAdd_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                // This assumes the grid is bound to a DataTable; any other source fails the cast
                // and is only logged.
                DataTable dtGrid = (DataTable)GridControl1.DataSource;

                DataRow dr = dtGrid.NewRow();
                // The column lookup ignores case when no exact match exists, so "TMCODE" finds
                // "TMCode".
                dr["TMCODE"] = txtTMCode.Text;
                // The boolean columns of the new row stay DBNull. Codes are not checked for
                // duplicates, so adding "A1" twice gives two rows.
                dr["TMName"] = txtTMName.Text;

                dtGrid.Rows.Add(dr);

                // PopulateColumns rebuilds the view's columns from the table, so column options
                // set earlier, such as the read-only flags from PopulateData, are lost.
                GridControl1.DataSource = dtGrid;
                GridView1.PopulateColumns();

            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }

        private void frmCMTMLink_Load(System.Object sender, System.EventArgs e)
        {
            try
            {
                DataTable dtTemp = new DataTable();
                dtTemp.Columns.Add("TMCode");
                dtTemp.Columns.Add("TMName");
                // Typed as Boolean so the grid shows these three columns as check boxes rather
                // than text.
                dtTemp.Columns.Add("ReconciliationReqd", typeof(System.Boolean));
                dtTemp.Columns.Add("AutoReconcilliation", typeof(System.Boolean));
                dtTemp.Columns.Add("AutoRMS", typeof(System.Boolean));

                // An existing table with rows is kept as it is; a null or empty one is replaced
                // with the five-column schema.
                if (dtCMTMLink == null || dtCMTMLink.Rows.Count == 0)
                    dtCMTMLink = dtTemp;

                GridControl1.DataSource = dtCMTMLink;
                GridView1.PopulateColumns();

            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }

        private void btnClose_Click(System.Object sender, System.EventArgs e)
        {
            // An empty table is left unchanged, since there is no row to hold the client code.
            if (dtCMTMLink != null)
            {
                if (dtCMTMLink.Rows.Count > 0)
                {
                    // The column is added on first close only, so closing twice does not throw on
                    // a duplicate column.
                    if (dtCMTMLink.Columns.IndexOf("ClientCode") == -1)
                        dtCMTMLink.Columns.Add("ClientCode");

                    // Only the first row carries the client code; other rows leave it null.
                    dtCMTMLink.Rows[0]["ClientCode"] = ClientCode;
                }
            }

            // Hiding rather than closing keeps the form and its table alive for reuse.
            this.Hide();
        }

        public void PopulateData(DataTable dt)
        {
            try
            {

                // Rows may arrive from a non-UI thread, so the call is marshalled to the UI thread
                // and re-enters this method, where InvokeRequired is false.
                if (this.InvokeRequired)
                {

                    dg_PopulateData dgPopulate = new dg_PopulateData(PopulateData);
                    // Invoke blocks until the UI thread has run the call. An exception raised
                    // there is caught and logged by the inner call.
                    this.Invoke(dgPopulate, dt);

                }
                else
                {
                    GridControl1.DataSource = dt;
                    GridView1.PopulateColumns();

                    // Every column except the last is made read-only, so only the rightmost column
                    // stays editable. With five columns, i runs 0..3 and column 4 stays editable.
                    // With one or no columns nothing is locked.
                    for (int i = 0; i <= GridView1.Columns.Count - 2; i++)
                    {
                        GridView1.Columns[i].OptionsColumn.AllowEdit = false;
                    }

                }

            }
            catch (Exception ex)
            {
                ClassLibrary.mdlCommon.ErrorLog(ex);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The 15- and 20-character limits on the two text boxes cap what Add can
        /// put into TMCode and TMName. The "Master" caption stays until Title is set. Only Load,
        /// Add and Close have handlers attached.
        /// </summary>
        private void InitializeComponent()
        {
            this.GridControl1 = new DevExpress.XtraGrid.GridControl();
            this.GridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.GroupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.lblClientCd = new DevExpress.XtraEditors.LabelControl();
            this.txtTMCode = new DevExpress.XtraEditors.TextEdit();
            this.txtTMName = new DevExpress.XtraEditors.TextEdit();
            this.lblTMName = new DevExpress.XtraEditors.LabelControl();
            this.btnClose = new DevExpress.XtraEditors.SimpleButton();
            this.btnAdd = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GroupControl1)).BeginInit();
            this.GroupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTMCode.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTMName.Properties)).BeginInit();
            this.SuspendLayout();
            //
            // GridControl1
            //
            this.GridControl1.Location = new System.Drawing.Point(0, 76);
            this.GridControl1.MainView = this.GridView1;
            this.GridControl1.Name = "GridControl1";
            this.GridControl1.Size = new System.Drawing.Size(650, 289);
            this.GridControl1.TabIndex = 1;
            this.GridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.GridView1});
            //
            // GridView1
            //
            this.GridView1.GridControl = this.GridControl1;
            this.GridView1.Name = "GridView1";
            //
            // GroupControl1
            //
            this.GroupControl1.Appearance.BackColor = System.Drawing.Color.Azure;
            this.GroupControl1.Appearance.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Bold);
            this.GroupControl1.Appearance.Options.UseBackColor = true;
            this.GroupControl1.Appearance.Options.UseFont = true;
            this.GroupControl1.Controls.Add(this.btnClose);
            this.GroupControl1.Controls.Add(this.btnAdd);
            this.GroupControl1.Controls.Add(this.lblClientCd);
            this.GroupControl1.Controls.Add(this.txtTMCode);
            this.GroupControl1.Controls.Add(this.txtTMName);
            this.GroupControl1.Controls.Add(this.lblTMName);
            this.GroupControl1.Location = new System.Drawing.Point(1, 1);
            this.GroupControl1.Name = "GroupControl1";
            this.GroupControl1.Size = new System.Drawing.Size(645, 69);
            this.GroupControl1.TabIndex = 8;
            this.GroupControl1.Text = "TM Master";
            //
            // lblClientCd
            //
            this.lblClientCd.Location = new System.Drawing.Point(12, 32);
            this.lblClientCd.Name = "lblClientCd";
            this.lblClientCd.Size = new System.Drawing.Size(42, 13);
            this.lblClientCd.TabIndex = 1;
            this.lblClientCd.Text = "TM Code";
            //
            // txtTMCode
            //
            this.txtTMCode.Location = new System.Drawing.Point(83, 29);
            this.txtTMCode.Name = "txtTMCode";
            this.txtTMCode.Properties.MaxLength = 15;
            this.txtTMCode.Size = new System.Drawing.Size(112, 20);
            this.txtTMCode.TabIndex = 2;
            //
            // txtTMName
            //
            this.txtTMName.Location = new System.Drawing.Point(279, 29);
            this.txtTMName.Name = "txtTMName";
            this.txtTMName.Properties.MaxLength = 20;
            this.txtTMName.Size = new System.Drawing.Size(112, 20);
            this.txtTMName.TabIndex = 4;
            //
            // lblTMName
            //
            this.lblTMName.Location = new System.Drawing.Point(201, 32);
            this.lblTMName.Name = "lblTMName";
            this.lblTMName.Size = new System.Drawing.Size(44, 13);
            this.lblTMName.TabIndex = 3;
            this.lblTMName.Text = "TM Name";
            //
            // btnClose
            //
            this.btnClose.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btnClose.Appearance.Options.UseFont = true;
            this.btnClose.Location = new System.Drawing.Point(568, 32);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(58, 23);
            this.btnClose.TabIndex = 42;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            //
            // btnAdd
            //
            this.btnAdd.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btnAdd.Appearance.Options.UseFont = true;
            this.btnAdd.Location = new System.Drawing.Point(500, 31);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(58, 23);
            this.btnAdd.TabIndex = 41;
            this.btnAdd.Text = "Add";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            //
            // frmCMTMLink
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(650, 365);
            this.Controls.Add(this.GroupControl1);
            this.Controls.Add(this.GridControl1);
            this.Name = "frmCMTMLink";
            this.Text = "Master";
            this.Load += new System.EventHandler(this.frmCMTMLink_Load);
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GroupControl1)).EndInit();
            this.GroupControl1.ResumeLayout(false);
            this.GroupControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.txtTMCode.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtTMName.Properties)).EndInit();
            this.ResumeLayout(false);
        }

    }
}
