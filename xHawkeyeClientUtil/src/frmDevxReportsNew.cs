/*
 * Shows one server report in a DevExpress grid and sends the requests that fill it. The Load
 * handler chooses the filter controls for the message code and restores a column layout kept per
 * view. Buttons, combo changes, the context menu and a System.Timers timer all lead to ReqData,
 * which builds a ClientDataNEW and raises ReportReq. Results come back through PopulateData,
 * ShowErrMsg and NCDEXPopulateFiledetail, and each of them moves itself onto the UI thread first.
 * Configured reports build parameter controls and child menu entries from a shared menu table, and
 * open sub-reports as owned modal windows whose requests are relayed upward and whose tables are
 * forwarded down. The auto-refresh flag is shared by SetAutoRefresh, btnApply_Click, ReqData,
 * PopulateData and FormClosing, and it is toggled in a fixed order.
 */
namespace xHawkeyeClientUtil
{
    using ClassLibrary;
    using DevExpress.Data;
    using DevExpress.Utils;
    using DevExpress.XtraEditors;
    using DevExpress.XtraGrid;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.Base;
    using DevExpress.XtraGrid.Views.Grid;
    using GridSettings;
    using System;
    using System.Collections;
    using System.Data;
    using System.IO;
    using System.Timers;
    using System.Windows.Forms;
    using static xHawkEyeStructures.Custom;
    using static xHawkEyeStructures.mdlStructures;

    /// <summary>
    /// One instance serves one report. Sub-reports opened from the context menu are further
    /// instances of this same class, owned by the window that opened them, which links parent and
    /// child through owned forms and event relays.
    /// </summary>
    public class frmDevxReportsNew : XtraForm
    {
        /// <summary>
        /// Login ID placed in default-branch requests and handed to every sub-report this window
        /// opens.
        /// </summary>
        private string m_sLoginID;
        /// <summary>
        /// Created when auto-refresh starts and disposed and set to null when it stops. Its Elapsed
        /// event fires on a thread-pool thread, not the UI thread.
        /// </summary>
        private System.Timers.Timer m_objTimer;
        /// <summary>
        /// Besides driving Start/Stop, this flag is read by ReqData and PopulateData to stamp
        /// lblMsg with the time, and by FormClosing to stop a running timer.
        /// </summary>
        private bool m_bAutoRefresh = false;
        /// <summary>
        /// Chooses the request branch in ReqData, names the layout file under Output Files and is
        /// stored as text in the grid's Tag.
        /// </summary>
        private eReportViewType m_ReportView;
        /// <summary>
        /// Sent with every ReportReq this window raises. It also picks which filter controls the
        /// Load handler shows.
        /// </summary>
        private MessageCodes m_MsgCode;
        public string cNUMFORMAT = "#0 ;(#0)";
        public string cAMTFORMAT = "##,##0.00 ;(##,##0.00)";
        public string cPERFORMAT = "#0% ;(#0.00%)";
        public string cPERFORMATNew = "#0.00% ;(#0.00%)";
        /// <summary>
        /// These g_ formats are the ones FormatDevXCol applies. With g_NUMFORMAT, 5 shows as "5 "
        /// with a trailing space and -5 as "(5)".
        /// </summary>
        public string g_NUMFORMAT = "#0 ;(#0)";
        public string g_AMTFORMAT = "##,##0.00 ;(##,##0.00)";
        /// <summary>
        /// The % placeholder multiplies by 100, so 0.125 shows as 12.50% and -0.125 as (12.50%).
        /// Ratio values must therefore arrive as fractions.
        /// </summary>
        public string g_PERFORMAT = "#0.00% ;(#0.00%)";
        /// <summary>
        /// Starts true and is cleared at the end of the Load handler. Only cbotype's change handler
        /// checks it.
        /// </summary>
        private bool b_Formloading = true;
        /// <summary>
        /// Raw expiry values set by the caller before Load. Index i here matches item i in
        /// cboExpiry, and both ReqData and CurrencyCommLatestSPANReq depend on that. When it is
        /// null the expiry combo stays empty and span requests are not sent.
        /// </summary>
        private AutoCompleteStringCollection m_scNCDEXExpiries;
        /// <summary>
        /// Full file path of the saved grid layout. It is built in Load and reused in FormClosing,
        /// so restore and save always use the same file.
        /// </summary>
        private string m_regKeyClPosn;
        private eMasterData m_MasterData;
        /// <summary>
        /// Base window title. The status helpers append to this value rather than to Text.
        /// </summary>
        private string m_sTitle = "";
        /// <summary>
        /// Copied into the client-code box during Load, so it must be set before the form is shown.
        /// </summary>
        private string m_sClientCode = "";
        /// <summary>
        /// Segment placed in requests and in the structure ReqndOpenForm passes to OpenForm.
        /// </summary>
        private ExchSegment m_Seg = ExchSegment.None;
        /// <summary>
        /// Menu entry in the parent window that opened this one. The parent disables it, and this
        /// window re-enables it when closing.
        /// </summary>
        private ToolStripMenuItem m_ParentMenu;
        /// <summary>
        /// 0 marks a fixed report. Any other value marks a configured report in m_menuDt.
        /// PopulateData compares it with the code that arrives with each table.
        /// </summary>
        private int m_iReportCode = 0;
        /// <summary>
        /// Menu table read through the columns reportcode, ReportDesc, Reportparam, parentid,
        /// displayTitle, displayName, ReportCode, Seg and ProcName. Sub-reports receive a reference
        /// to this same table.
        /// </summary>
        private DataTable m_menuDt = new DataTable();
        /// <summary>
        /// When true, the custom-reports branch of Load sends a request as soon as the parameter
        /// controls exist.
        /// </summary>
        private bool m_ReqOnLoad = false;
        /// <summary>
        /// Row from the parent's grid, passed to CreateControls when the parameter controls are
        /// built.
        /// </summary>
        private DataRow m_CurrentRow;
        internal SimpleButton btnRefresh;
        internal SimpleButton btnApply;
        internal ContextMenuStrip cmnuDevXReport;
        internal ToolStripMenuItem cmnuRefresh;
        internal ToolStripMenuItem cmnuLGridSettings;
        internal ToolStripMenuItem cmnuLHide;
        internal ToolStripMenuItem cmnuLUnhide;
        internal ToolStripMenuItem cmnuSaveAs;
        internal ToolStripMenuItem mnuSaveExcel;
        internal ToolStripMenuItem mnuSaveCSV;
        internal ToolStripMenuItem cmnuVerticalView;
        internal ToolStripMenuItem cmnuAddCol;
        internal ToolStripSeparator tlpSeparator1;
        internal ToolStripMenuItem cmnuCombinedPosn;
        internal ToolStripMenuItem cmnuCommodityMargin;
        internal xtb.xtb xtbClientCode;
        private Label lblMsg;
        private NumericUpDown NumUPDN_Interval;
        private Panel pnlFilter;
        private GroupBox grpAutoRefresh;
        private GridControl grdCtrlRMSReport;
        private GridView GridView1;
        private Label lblClientCode;
        private Panel pnlSpan;
        private Label lblExpiry;
        private Label lblLastSpan;
        private ComboBox cbotype;
        private ComboBox cboExpiry;
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Builds and lays out the controls and wires their handlers. The context menu is attached
        /// to the grid in the constructors, not here. The interval spinner has a minimum of 1, so
        /// the refresh period is never below one minute.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraGrid.StyleFormatCondition styleFormatCondition1 = new DevExpress.XtraGrid.StyleFormatCondition();
            this.btnRefresh = new DevExpress.XtraEditors.SimpleButton();
            this.btnApply = new DevExpress.XtraEditors.SimpleButton();
            this.cmnuDevXReport = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.cmnuRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuLGridSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuLHide = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuLUnhide = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuSaveAs = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSaveExcel = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSaveCSV = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuVerticalView = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuAddCol = new System.Windows.Forms.ToolStripMenuItem();
            this.tlpSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.cmnuCombinedPosn = new System.Windows.Forms.ToolStripMenuItem();
            this.cmnuCommodityMargin = new System.Windows.Forms.ToolStripMenuItem();
            this.lblMsg = new System.Windows.Forms.Label();
            this.NumUPDN_Interval = new System.Windows.Forms.NumericUpDown();
            this.pnlFilter = new System.Windows.Forms.Panel();
            this.pnlSpan = new System.Windows.Forms.Panel();
            this.lblLastSpan = new System.Windows.Forms.Label();
            this.cbotype = new System.Windows.Forms.ComboBox();
            this.cboExpiry = new System.Windows.Forms.ComboBox();
            this.lblExpiry = new System.Windows.Forms.Label();
            this.lblClientCode = new System.Windows.Forms.Label();
            this.xtbClientCode = new xtb.xtb(this.components);
            this.grpAutoRefresh = new System.Windows.Forms.GroupBox();
            this.grdCtrlRMSReport = new DevExpress.XtraGrid.GridControl();
            this.GridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.cmnuDevXReport.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.NumUPDN_Interval)).BeginInit();
            this.pnlFilter.SuspendLayout();
            this.pnlSpan.SuspendLayout();
            this.grpAutoRefresh.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdCtrlRMSReport)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // btnRefresh
            // 
            this.btnRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnRefresh.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btnRefresh.Appearance.Options.UseFont = true;
            this.btnRefresh.Location = new System.Drawing.Point(1334, 14);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(58, 23);
            this.btnRefresh.TabIndex = 42;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnApply
            // 
            this.btnApply.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btnApply.Appearance.Options.UseFont = true;
            this.btnApply.Location = new System.Drawing.Point(58, 16);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(58, 23);
            this.btnApply.TabIndex = 42;
            this.btnApply.Text = "Start";
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // cmnuDevXReport
            // 
            this.cmnuDevXReport.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.cmnuDevXReport.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.cmnuRefresh,
            this.cmnuLGridSettings,
            this.cmnuSaveAs,
            this.cmnuVerticalView,
            this.cmnuAddCol,
            this.tlpSeparator1,
            this.cmnuCombinedPosn,
            this.cmnuCommodityMargin});
            this.cmnuDevXReport.Name = "cmnuClntRealTime";
            this.cmnuDevXReport.Size = new System.Drawing.Size(188, 186);
            // 
            // cmnuRefresh
            // 
            this.cmnuRefresh.Name = "cmnuRefresh";
            this.cmnuRefresh.ShortcutKeys = System.Windows.Forms.Keys.F5;
            this.cmnuRefresh.Size = new System.Drawing.Size(187, 22);
            this.cmnuRefresh.Text = "Refresh";
            this.cmnuRefresh.Click += new System.EventHandler(this.cmnuRefresh_Click);
            // 
            // cmnuLGridSettings
            // 
            this.cmnuLGridSettings.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.cmnuLHide,
            this.cmnuLUnhide});
            this.cmnuLGridSettings.Name = "cmnuLGridSettings";
            this.cmnuLGridSettings.Size = new System.Drawing.Size(187, 22);
            this.cmnuLGridSettings.Text = "Grid Settings";
            this.cmnuLGridSettings.Visible = false;
            // 
            // cmnuLHide
            // 
            this.cmnuLHide.Name = "cmnuLHide";
            this.cmnuLHide.Size = new System.Drawing.Size(150, 22);
            this.cmnuLHide.Text = "Hide Columns";
            // 
            // cmnuLUnhide
            // 
            this.cmnuLUnhide.Name = "cmnuLUnhide";
            this.cmnuLUnhide.Size = new System.Drawing.Size(150, 22);
            this.cmnuLUnhide.Text = "Unhide Columns";
            // 
            // cmnuSaveAs
            // 
            this.cmnuSaveAs.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSaveExcel,
            this.mnuSaveCSV});
            this.cmnuSaveAs.Name = "cmnuSaveAs";
            this.cmnuSaveAs.Size = new System.Drawing.Size(187, 22);
            this.cmnuSaveAs.Text = "Save  As";
            // 
            // mnuSaveExcel
            // 
            this.mnuSaveExcel.Name = "mnuSaveExcel";
            this.mnuSaveExcel.Size = new System.Drawing.Size(99, 22);
            this.mnuSaveExcel.Text = "Excel";
            this.mnuSaveExcel.Click += new System.EventHandler(this.mnuSaveExcel_Click);
            // 
            // mnuSaveCSV
            // 
            this.mnuSaveCSV.Name = "mnuSaveCSV";
            this.mnuSaveCSV.Size = new System.Drawing.Size(99, 22);
            this.mnuSaveCSV.Text = "CSV";
            this.mnuSaveCSV.Click += new System.EventHandler(this.mnuSaveCSV_Click);
            // 
            // cmnuVerticalView
            // 
            this.cmnuVerticalView.Name = "cmnuVerticalView";
            this.cmnuVerticalView.Size = new System.Drawing.Size(187, 22);
            this.cmnuVerticalView.Text = "Vertical View";
            this.cmnuVerticalView.Visible = false;
            // 
            // cmnuAddCol
            // 
            this.cmnuAddCol.Name = "cmnuAddCol";
            this.cmnuAddCol.Size = new System.Drawing.Size(187, 22);
            this.cmnuAddCol.Text = "Add Column";
            this.cmnuAddCol.Click += new System.EventHandler(this.cmnuAddCol_Click);
            // 
            // tlpSeparator1
            // 
            this.tlpSeparator1.Name = "tlpSeparator1";
            this.tlpSeparator1.Size = new System.Drawing.Size(184, 6);
            // 
            // cmnuCombinedPosn
            // 
            this.cmnuCombinedPosn.Name = "cmnuCombinedPosn";
            this.cmnuCombinedPosn.Size = new System.Drawing.Size(187, 22);
            this.cmnuCombinedPosn.Text = "Combined Position Data";
            this.cmnuCombinedPosn.Click += new System.EventHandler(this.cmnuCombinedPosn_Click);
            // 
            // cmnuCommodityMargin
            // 
            this.cmnuCommodityMargin.Name = "cmnuCommodityMargin";
            this.cmnuCommodityMargin.Size = new System.Drawing.Size(187, 22);
            this.cmnuCommodityMargin.Text = "Combined Margin Data";
            this.cmnuCommodityMargin.Click += new System.EventHandler(this.cmnuCommodityMargin_Click);
            // 
            // lblMsg
            // 
            this.lblMsg.AutoSize = true;
            this.lblMsg.Location = new System.Drawing.Point(122, 22);
            this.lblMsg.Name = "lblMsg";
            this.lblMsg.Size = new System.Drawing.Size(100, 13);
            this.lblMsg.TabIndex = 44;
            this.lblMsg.Text = "Auto Refresh is Off";
            // 
            // NumUPDN_Interval
            // 
            this.NumUPDN_Interval.Location = new System.Drawing.Point(7, 18);
            this.NumUPDN_Interval.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.NumUPDN_Interval.Name = "NumUPDN_Interval";
            this.NumUPDN_Interval.Size = new System.Drawing.Size(45, 21);
            this.NumUPDN_Interval.TabIndex = 43;
            this.NumUPDN_Interval.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            // 
            // pnlFilter
            // 
            this.pnlFilter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pnlFilter.Controls.Add(this.pnlSpan);
            this.pnlFilter.Controls.Add(this.lblClientCode);
            this.pnlFilter.Controls.Add(this.xtbClientCode);
            this.pnlFilter.Controls.Add(this.grpAutoRefresh);
            this.pnlFilter.Controls.Add(this.btnRefresh);
            this.pnlFilter.Location = new System.Drawing.Point(4, 2);
            this.pnlFilter.Name = "pnlFilter";
            this.pnlFilter.Size = new System.Drawing.Size(1396, 49);
            this.pnlFilter.TabIndex = 46;
            // 
            // pnlSpan
            // 
            this.pnlSpan.Controls.Add(this.lblLastSpan);
            this.pnlSpan.Controls.Add(this.cbotype);
            this.pnlSpan.Controls.Add(this.cboExpiry);
            this.pnlSpan.Controls.Add(this.lblExpiry);
            this.pnlSpan.Location = new System.Drawing.Point(6, 8);
            this.pnlSpan.Name = "pnlSpan";
            this.pnlSpan.Size = new System.Drawing.Size(830, 33);
            this.pnlSpan.TabIndex = 74;
            // 
            // lblLastSpan
            // 
            this.lblLastSpan.AutoSize = true;
            this.lblLastSpan.Location = new System.Drawing.Point(299, 10);
            this.lblLastSpan.Name = "lblLastSpan";
            this.lblLastSpan.Size = new System.Drawing.Size(54, 13);
            this.lblLastSpan.TabIndex = 47;
            this.lblLastSpan.Text = "Last Span";
            // 
            // cbotype
            // 
            this.cbotype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbotype.FormattingEnabled = true;
            this.cbotype.Location = new System.Drawing.Point(172, 7);
            this.cbotype.Name = "cbotype";
            this.cbotype.Size = new System.Drawing.Size(121, 21);
            this.cbotype.TabIndex = 46;
            this.cbotype.SelectedIndexChanged += new System.EventHandler(this.cbotype_SelectedIndexChanged);
            // 
            // cboExpiry
            // 
            this.cboExpiry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboExpiry.FormattingEnabled = true;
            this.cboExpiry.Location = new System.Drawing.Point(46, 6);
            this.cboExpiry.Name = "cboExpiry";
            this.cboExpiry.Size = new System.Drawing.Size(121, 21);
            this.cboExpiry.TabIndex = 46;
            this.cboExpiry.SelectedIndexChanged += new System.EventHandler(this.cboExpiry_SelectedIndexChanged);
            // 
            // lblExpiry
            // 
            this.lblExpiry.AutoSize = true;
            this.lblExpiry.Location = new System.Drawing.Point(3, 11);
            this.lblExpiry.Name = "lblExpiry";
            this.lblExpiry.Size = new System.Drawing.Size(37, 13);
            this.lblExpiry.TabIndex = 45;
            this.lblExpiry.Text = "Expiry";
            // 
            // lblClientCode
            // 
            this.lblClientCode.AutoSize = true;
            this.lblClientCode.Location = new System.Drawing.Point(3, 19);
            this.lblClientCode.Name = "lblClientCode";
            this.lblClientCode.Size = new System.Drawing.Size(62, 13);
            this.lblClientCode.TabIndex = 73;
            this.lblClientCode.Text = "Client Code";
            // 
            // xtbClientCode
            // 
            this.xtbClientCode.Alignment = xtb.xtb.eAlign.Left;
            this.xtbClientCode.AllowDefaultDate = true;
            this.xtbClientCode.AllowNegative = false;
            this.xtbClientCode.AllowSpaces = true;
            this.xtbClientCode.AllowSplChars = false;
            this.xtbClientCode.Appearance = 0;
            this.xtbClientCode.AssocCtl = "";
            this.xtbClientCode.AutoCorrectDates = true;
            this.xtbClientCode.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbClientCode.BorderStyle1 = xtb.xtb.eBorderStyle.FixedSingle;
            this.xtbClientCode.CaseType = xtb.xtb.eCaseType.Upper;
            this.xtbClientCode.DataType = xtb.xtb.eDataType.General;
            this.xtbClientCode.DateMask = "dd/mm/yyyy";
            this.xtbClientCode.DecimalPlaces = ((short)(0));
            this.xtbClientCode.DefaultText = "";
            this.xtbClientCode.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(221)))), ((int)(((byte)(221)))));
            this.xtbClientCode.Editable = true;
            this.xtbClientCode.FieldName = "";
            this.xtbClientCode.ForeColor = System.Drawing.Color.Gray;
            this.xtbClientCode.GotFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.xtbClientCode.InlineLabel = "";
            this.xtbClientCode.Location = new System.Drawing.Point(72, 16);
            this.xtbClientCode.LockedColor = System.Drawing.Color.FromArgb(((int)(((byte)(190)))), ((int)(((byte)(222)))), ((int)(((byte)(223)))));
            this.xtbClientCode.LockedForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.xtbClientCode.LostFocusColor = System.Drawing.Color.FromArgb(((int)(((byte)(220)))), ((int)(((byte)(240)))), ((int)(((byte)(255)))));
            this.xtbClientCode.MaintainState = true;
            this.xtbClientCode.MustFillColor = System.Drawing.Color.FromArgb(((int)(((byte)(191)))), ((int)(((byte)(227)))), ((int)(((byte)(247)))));
            this.xtbClientCode.Name = "xtbClientCode";
            this.xtbClientCode.Persist = false;
            this.xtbClientCode.RangeMax = 0D;
            this.xtbClientCode.RangeMin = 0D;
            this.xtbClientCode.Required = false;
            this.xtbClientCode.SaveData = true;
            this.xtbClientCode.Size = new System.Drawing.Size(89, 21);
            this.xtbClientCode.TabIndex = 72;
            this.xtbClientCode.TabOnReturnKey = true;
            this.xtbClientCode.ValidData = true;
            this.xtbClientCode.ValidKeys = "";
            this.xtbClientCode.ValidKeysData = null;
            // 
            // grpAutoRefresh
            // 
            this.grpAutoRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.grpAutoRefresh.Controls.Add(this.btnApply);
            this.grpAutoRefresh.Controls.Add(this.lblMsg);
            this.grpAutoRefresh.Controls.Add(this.NumUPDN_Interval);
            this.grpAutoRefresh.Location = new System.Drawing.Point(1059, 3);
            this.grpAutoRefresh.Name = "grpAutoRefresh";
            this.grpAutoRefresh.Size = new System.Drawing.Size(269, 42);
            this.grpAutoRefresh.TabIndex = 45;
            this.grpAutoRefresh.TabStop = false;
            this.grpAutoRefresh.Text = "Auto Refresh";
            // 
            // grdCtrlRMSReport
            // 
            this.grdCtrlRMSReport.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grdCtrlRMSReport.Location = new System.Drawing.Point(3, 57);
            this.grdCtrlRMSReport.MainView = this.GridView1;
            this.grdCtrlRMSReport.Name = "grdCtrlRMSReport";
            this.grdCtrlRMSReport.Size = new System.Drawing.Size(1393, 498);
            this.grdCtrlRMSReport.TabIndex = 98;
            this.grdCtrlRMSReport.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.GridView1});
            this.grdCtrlRMSReport.Click += new System.EventHandler(this.grdCtrlRMSReport_Click);
            // 
            // GridView1
            // 
            this.GridView1.Appearance.ColumnFilterButton.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.ColumnFilterButton.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(132)))), ((int)(((byte)(171)))), ((int)(((byte)(228)))));
            this.GridView1.Appearance.ColumnFilterButton.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.ColumnFilterButton.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.ColumnFilterButton.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.GridView1.Appearance.ColumnFilterButton.Options.UseBackColor = true;
            this.GridView1.Appearance.ColumnFilterButton.Options.UseBorderColor = true;
            this.GridView1.Appearance.ColumnFilterButton.Options.UseForeColor = true;
            this.GridView1.Appearance.ColumnFilterButtonActive.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(247)))), ((int)(((byte)(251)))), ((int)(((byte)(255)))));
            this.GridView1.Appearance.ColumnFilterButtonActive.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(154)))), ((int)(((byte)(190)))), ((int)(((byte)(243)))));
            this.GridView1.Appearance.ColumnFilterButtonActive.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(247)))), ((int)(((byte)(251)))), ((int)(((byte)(255)))));
            this.GridView1.Appearance.ColumnFilterButtonActive.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.ColumnFilterButtonActive.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.GridView1.Appearance.ColumnFilterButtonActive.Options.UseBackColor = true;
            this.GridView1.Appearance.ColumnFilterButtonActive.Options.UseBorderColor = true;
            this.GridView1.Appearance.ColumnFilterButtonActive.Options.UseForeColor = true;
            this.GridView1.Appearance.Empty.BackColor = System.Drawing.Color.White;
            this.GridView1.Appearance.Empty.BackColor2 = System.Drawing.Color.White;
            this.GridView1.Appearance.Empty.Options.UseBackColor = true;
            this.GridView1.Appearance.EvenRow.BackColor = System.Drawing.Color.White;
            this.GridView1.Appearance.EvenRow.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.EvenRow.Options.UseBackColor = true;
            this.GridView1.Appearance.EvenRow.Options.UseForeColor = true;
            this.GridView1.Appearance.FilterCloseButton.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.FilterCloseButton.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(132)))), ((int)(((byte)(171)))), ((int)(((byte)(228)))));
            this.GridView1.Appearance.FilterCloseButton.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.FilterCloseButton.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.FilterCloseButton.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.GridView1.Appearance.FilterCloseButton.Options.UseBackColor = true;
            this.GridView1.Appearance.FilterCloseButton.Options.UseBorderColor = true;
            this.GridView1.Appearance.FilterCloseButton.Options.UseForeColor = true;
            this.GridView1.Appearance.FilterPanel.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(62)))), ((int)(((byte)(109)))), ((int)(((byte)(185)))));
            this.GridView1.Appearance.FilterPanel.BackColor2 = System.Drawing.Color.White;
            this.GridView1.Appearance.FilterPanel.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.FilterPanel.Options.UseBackColor = true;
            this.GridView1.Appearance.FilterPanel.Options.UseForeColor = true;
            this.GridView1.Appearance.FixedLine.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(59)))), ((int)(((byte)(97)))), ((int)(((byte)(156)))));
            this.GridView1.Appearance.FixedLine.Options.UseBackColor = true;
            this.GridView1.Appearance.FixedLine.Options.UseTextOptions = true;
            this.GridView1.Appearance.FixedLine.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap;
            this.GridView1.Appearance.FocusedCell.BackColor = System.Drawing.Color.White;
            this.GridView1.Appearance.FocusedCell.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.FocusedCell.Options.UseBackColor = true;
            this.GridView1.Appearance.FocusedCell.Options.UseForeColor = true;
            this.GridView1.Appearance.FocusedRow.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(49)))), ((int)(((byte)(106)))), ((int)(((byte)(197)))));
            this.GridView1.Appearance.FocusedRow.BorderColor = System.Drawing.Color.White;
            this.GridView1.Appearance.FocusedRow.ForeColor = System.Drawing.Color.White;
            this.GridView1.Appearance.FocusedRow.Options.UseBackColor = true;
            this.GridView1.Appearance.FocusedRow.Options.UseBorderColor = true;
            this.GridView1.Appearance.FocusedRow.Options.UseForeColor = true;
            this.GridView1.Appearance.FooterPanel.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.FooterPanel.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(132)))), ((int)(((byte)(171)))), ((int)(((byte)(228)))));
            this.GridView1.Appearance.FooterPanel.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.FooterPanel.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.FooterPanel.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.GridView1.Appearance.FooterPanel.Options.UseBackColor = true;
            this.GridView1.Appearance.FooterPanel.Options.UseBorderColor = true;
            this.GridView1.Appearance.FooterPanel.Options.UseForeColor = true;
            this.GridView1.Appearance.FooterPanel.Options.UseTextOptions = true;
            this.GridView1.Appearance.GroupButton.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(193)))), ((int)(((byte)(216)))), ((int)(((byte)(247)))));
            this.GridView1.Appearance.GroupButton.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(193)))), ((int)(((byte)(216)))), ((int)(((byte)(247)))));
            this.GridView1.Appearance.GroupButton.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.GroupButton.Options.UseBackColor = true;
            this.GridView1.Appearance.GroupButton.Options.UseBorderColor = true;
            this.GridView1.Appearance.GroupButton.Options.UseForeColor = true;
            this.GridView1.Appearance.GroupFooter.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(193)))), ((int)(((byte)(216)))), ((int)(((byte)(247)))));
            this.GridView1.Appearance.GroupFooter.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(193)))), ((int)(((byte)(216)))), ((int)(((byte)(247)))));
            this.GridView1.Appearance.GroupFooter.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.GroupFooter.Options.UseBackColor = true;
            this.GridView1.Appearance.GroupFooter.Options.UseBorderColor = true;
            this.GridView1.Appearance.GroupFooter.Options.UseForeColor = true;
            this.GridView1.Appearance.GroupPanel.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(62)))), ((int)(((byte)(109)))), ((int)(((byte)(185)))));
            this.GridView1.Appearance.GroupPanel.BackColor2 = System.Drawing.Color.White;
            this.GridView1.Appearance.GroupPanel.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.GroupPanel.Options.UseBackColor = true;
            this.GridView1.Appearance.GroupPanel.Options.UseForeColor = true;
            this.GridView1.Appearance.GroupRow.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(193)))), ((int)(((byte)(216)))), ((int)(((byte)(247)))));
            this.GridView1.Appearance.GroupRow.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(193)))), ((int)(((byte)(216)))), ((int)(((byte)(247)))));
            this.GridView1.Appearance.GroupRow.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.GroupRow.Options.UseBackColor = true;
            this.GridView1.Appearance.GroupRow.Options.UseBorderColor = true;
            this.GridView1.Appearance.GroupRow.Options.UseForeColor = true;
            this.GridView1.Appearance.HeaderPanel.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.HeaderPanel.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(132)))), ((int)(((byte)(171)))), ((int)(((byte)(228)))));
            this.GridView1.Appearance.HeaderPanel.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.HeaderPanel.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.HeaderPanel.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
            this.GridView1.Appearance.HeaderPanel.Options.UseBackColor = true;
            this.GridView1.Appearance.HeaderPanel.Options.UseBorderColor = true;
            this.GridView1.Appearance.HeaderPanel.Options.UseForeColor = true;
            this.GridView1.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(106)))), ((int)(((byte)(153)))), ((int)(((byte)(228)))));
            this.GridView1.Appearance.HideSelectionRow.BorderColor = System.Drawing.Color.White;
            this.GridView1.Appearance.HideSelectionRow.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(208)))), ((int)(((byte)(224)))), ((int)(((byte)(251)))));
            this.GridView1.Appearance.HideSelectionRow.Options.UseBackColor = true;
            this.GridView1.Appearance.HideSelectionRow.Options.UseBorderColor = true;
            this.GridView1.Appearance.HideSelectionRow.Options.UseForeColor = true;
            this.GridView1.Appearance.HorzLine.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.HorzLine.Options.UseBackColor = true;
            this.GridView1.Appearance.OddRow.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(208)))), ((int)(((byte)(224)))), ((int)(((byte)(251)))));
            this.GridView1.Appearance.OddRow.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(208)))), ((int)(((byte)(224)))), ((int)(((byte)(251)))));
            this.GridView1.Appearance.OddRow.BorderColor = System.Drawing.Color.White;
            this.GridView1.Appearance.OddRow.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.OddRow.Options.UseBackColor = true;
            this.GridView1.Appearance.OddRow.Options.UseBorderColor = true;
            this.GridView1.Appearance.OddRow.Options.UseForeColor = true;
            this.GridView1.Appearance.Preview.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(249)))), ((int)(((byte)(252)))), ((int)(((byte)(255)))));
            this.GridView1.Appearance.Preview.Font = new System.Drawing.Font("Verdana", 7.5F);
            this.GridView1.Appearance.Preview.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(88)))), ((int)(((byte)(129)))), ((int)(((byte)(185)))));
            this.GridView1.Appearance.Preview.Options.UseBackColor = true;
            this.GridView1.Appearance.Preview.Options.UseFont = true;
            this.GridView1.Appearance.Preview.Options.UseForeColor = true;
            this.GridView1.Appearance.Row.BackColor = System.Drawing.Color.White;
            this.GridView1.Appearance.Row.ForeColor = System.Drawing.Color.Black;
            this.GridView1.Appearance.Row.Options.UseBackColor = true;
            this.GridView1.Appearance.Row.Options.UseForeColor = true;
            this.GridView1.Appearance.RowSeparator.BackColor = System.Drawing.Color.White;
            this.GridView1.Appearance.RowSeparator.BackColor2 = System.Drawing.Color.White;
            this.GridView1.Appearance.RowSeparator.Options.UseBackColor = true;
            this.GridView1.Appearance.SelectedRow.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(69)))), ((int)(((byte)(126)))), ((int)(((byte)(217)))));
            this.GridView1.Appearance.SelectedRow.BorderColor = System.Drawing.Color.White;
            this.GridView1.Appearance.SelectedRow.ForeColor = System.Drawing.Color.White;
            this.GridView1.Appearance.SelectedRow.Options.UseBackColor = true;
            this.GridView1.Appearance.SelectedRow.Options.UseBorderColor = true;
            this.GridView1.Appearance.SelectedRow.Options.UseForeColor = true;
            this.GridView1.Appearance.TopNewRow.BackColor = System.Drawing.Color.White;
            this.GridView1.Appearance.TopNewRow.Options.UseBackColor = true;
            this.GridView1.Appearance.VertLine.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(221)))), ((int)(((byte)(236)))), ((int)(((byte)(254)))));
            this.GridView1.Appearance.VertLine.Options.UseBackColor = true;
            this.GridView1.FormatConditions.AddRange(new DevExpress.XtraGrid.StyleFormatCondition[] {
            styleFormatCondition1});
            this.GridView1.GridControl = this.grdCtrlRMSReport;
            this.GridView1.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleAlways;
            this.GridView1.HorzScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always;
            this.GridView1.Name = "GridView1";
            this.GridView1.OptionsNavigation.AutoMoveRowFocus = false;
            this.GridView1.OptionsPrint.EnableAppearanceEvenRow = true;
            this.GridView1.OptionsPrint.EnableAppearanceOddRow = true;
            this.GridView1.OptionsPrint.UsePrintStyles = true;
            this.GridView1.OptionsView.ColumnAutoWidth = false;
            this.GridView1.OptionsView.EnableAppearanceEvenRow = true;
            this.GridView1.OptionsView.EnableAppearanceOddRow = true;
            this.GridView1.OptionsView.ShowAutoFilterRow = true;
            this.GridView1.OptionsView.ShowGroupPanel = false;
            this.GridView1.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowOnlyInEditor;
            this.GridView1.VertScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always;
            // 
            // frmDevxReportsNew
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1400, 556);
            this.Controls.Add(this.grdCtrlRMSReport);
            this.Controls.Add(this.pnlFilter);
            this.Name = "frmDevxReportsNew";
            this.Text = "Master";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmDevxReportsNew_FormClosing);
            this.Load += new System.EventHandler(this.frmDevxReportsNew_Load);
            this.cmnuDevXReport.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.NumUPDN_Interval)).EndInit();
            this.pnlFilter.ResumeLayout(false);
            this.pnlFilter.PerformLayout();
            this.pnlSpan.ResumeLayout(false);
            this.pnlSpan.PerformLayout();
            this.grpAutoRefresh.ResumeLayout(false);
            this.grpAutoRefresh.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdCtrlRMSReport)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).EndInit();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// The grid's Tag carries the view name. Report code stays 0, which PopulateData expects
        /// for fixed reports.
        /// </summary>
        public frmDevxReportsNew(string sLoginID, eReportViewType oReportView, MessageCodes MsgCode, ExchSegment Seg)
        {
            this.InitializeComponent();
            clsFormSettings oFormSettings = new clsFormSettings();
            oFormSettings.ParentForm = this;
            oFormSettings.FormName = base.Name;
            oFormSettings.UserId = sLoginID;
            this.m_sLoginID = sLoginID;
            this.m_ReportView = oReportView;
            this.m_Seg = Seg;
            // The Tag holds the enum's name as text.
            this.grdCtrlRMSReport.Tag = this.m_ReportView.ToString();
            // The menu is attached to the grid only, so right-clicking the filter panel shows
            // nothing.
            this.grdCtrlRMSReport.ContextMenuStrip = this.cmnuDevXReport;
            this.m_MsgCode = MsgCode;
        }

        /// <summary>
        /// Used for configured sub-reports. iReportNo must match the code the server returns with
        /// the table, or PopulateData forwards the data instead of showing it.
        /// </summary>
        public frmDevxReportsNew(string sLoginID, eReportViewType oReportView, MessageCodes MsgCode, ExchSegment Seg, int iReportNo)
        {
            this.InitializeComponent();
            clsFormSettings oFormSettings = new clsFormSettings();
            oFormSettings.ParentForm = this;
            oFormSettings.FormName = base.Name;
            oFormSettings.UserId = sLoginID;
            this.m_sLoginID = sLoginID;
            this.m_ReportView = oReportView;
            // The code is set before Load runs, because ShowControls, ReqData and getProcName read
            // it to find this report's row in m_menuDt.
            this.m_iReportCode = iReportNo;
            this.m_Seg = Seg;
            this.grdCtrlRMSReport.Tag = this.m_ReportView.ToString();
            this.grdCtrlRMSReport.ContextMenuStrip = this.cmnuDevXReport;
            this.m_MsgCode = MsgCode;
        }

        /// <summary>
        /// Raised directly, without a null check, by ReqData, CurrencyCommLatestSPANReq and the
        /// child relay. A handler must be attached before any request path runs, or the
        /// NullReferenceException is caught and only logged.
        /// </summary>
        public event DgReportReq ReportReq;

        /// <summary>
        /// Receives timestamped status text, for example after a request is sent or data has been
        /// shown.
        /// </summary>
        public event DgShowActivity ShowActivity;

        /// <summary>
        /// Raised by ReqndOpenForm with a client and segment structure and the message code of the
        /// view to open.
        /// </summary>
        public event DgOpenForm OpenForm;

        public event DgOpenForm1 OpenForm1;

        /// <summary>
        /// Setting the title also sets the window text. The status helpers append suffixes to this
        /// stored value, so the base title survives repeated requests.
        /// </summary>
        public string Title
        {
            get
            {
                return this.m_sTitle;
            }
            set
            {
                this.m_sTitle = value;
                this.Text = value;
            }
        }

        public eMasterData MasterData
        {
            get
            {
                return this.m_MasterData;
            }
            set
            {
                this.m_MasterData = value;
            }
        }

        public string ClientCode
        {
            get
            {
                return this.m_sClientCode;
            }
            set
            {
                this.m_sClientCode = value;
            }
        }

        public ExchSegment Seg
        {
            get
            {
                return this.m_Seg;
            }
            set
            {
                this.m_Seg = value;
            }
        }

        /// <summary>
        /// Must be assigned before the form loads, because the expiry combo is filled only once, in
        /// the Load handler.
        /// </summary>
        public AutoCompleteStringCollection scNCDEXExpiries
        {
            get
            {
                return this.m_scNCDEXExpiries;
            }
            set
            {
                this.m_scNCDEXExpiries = value;
            }
        }

        /// <summary>
        /// Set by mnuDynamicMenuClick before the child is shown.
        /// </summary>
        public ToolStripMenuItem ParentMenu
        {
            get
            {
                return this.m_ParentMenu;
            }
            set
            {
                this.m_ParentMenu = value;
            }
        }

        public int ReportCode
        {
            get
            {
                return this.m_iReportCode;
            }
            set
            {
                this.m_iReportCode = value;
            }
        }

        /// <summary>
        /// Assigning this stores a reference, so parent and sub-reports read one shared table.
        /// </summary>
        public DataTable menuDt
        {
            get
            {
                return this.m_menuDt;
            }
            set
            {
                this.m_menuDt = value;
            }
        }

        /// <summary>
        /// Set by mnuDynamicMenuClick so the child requests data as soon as it loads.
        /// </summary>
        public bool ReqOnLoad
        {
            get
            {
                return this.m_ReqOnLoad;
            }
            set
            {
                this.m_ReqOnLoad = value;
            }
        }

        /// <summary>
        /// Handed to CreateControls in ShowControls. It may hold no row if the parent grid had
        /// nothing focused.
        /// </summary>
        public DataRow CurrentRow
        {
            get
            {
                return this.m_CurrentRow;
            }
            set
            {
                this.m_CurrentRow = value;
            }
        }

        private void btnUpdate_Click(object sender, EventArgs e)
        {
            try
            {
                DataTable table = (DataTable) this.grdCtrlRMSReport.DataSource;
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        private void frmDevxReportsNew_Load(object sender, EventArgs e)
        {            
            try
            {
                // Blocks cbotype_SelectedIndexChanged from sending a request while the combos are
                // filled below. The flag is cleared after the catch, so it resets even if setup
                // throws.
                this.b_Formloading = true;

                // The Output Files folder holds the per-view layout files, and it must exist
                // before FormClosing saves a layout into it.
                if (!Directory.Exists(Application.StartupPath + @"\Output Files\"))
                {
                    Directory.CreateDirectory(Application.StartupPath + @"\Output Files\");
                }

                // Turns off editing for the whole view. PopulateData later also locks editing on
                // individual columns.
                this.GridView1.OptionsBehavior.Editable = false;
                // The layout file is stored per report view under Output Files. Each view keeps
                // its own column layout, which is saved again on closing.
                this.m_regKeyClPosn = Application.StartupPath + @"\Output Files\" + this.m_ReportView.ToString();
                // Any restore exception is logged, and the grid keeps its designer layout.
                this.RestoreLayoutXML(this.m_regKeyClPosn);
                // The combined-data entries and the span panel start hidden. The switch below
                // shows them again only for the codes that need them.
                this.cmnuCombinedPosn.Visible = false;
                this.cmnuCommodityMargin.Visible = false;
                pnlSpan.Visible = false;                
                // Shows the preset client code, whether or not this view makes the box visible.
                this.xtbClientCode.Text = this.m_sClientCode;

                switch (this.m_MsgCode)
                {
                    case MessageCodes.MSGSPANREQNCDEX:
                    case MessageCodes.MSGLATESTSPANREQNCDEX:
                    case MessageCodes.MSGIND_NSX_OUTRIGHT_CURR_POSN_RPT_REQ:
                        pnlSpan.Visible = true;
                        // Only the NCDEX span request uses the type and expiry selectors. The
                        // other two codes show just the last-span label.
                        this.cbotype.Visible = this.m_MsgCode == MessageCodes.MSGSPANREQNCDEX;
                        this.cboExpiry.Visible = this.m_MsgCode == MessageCodes.MSGSPANREQNCDEX;
                        this.lblExpiry.Visible = this.m_MsgCode == MessageCodes.MSGSPANREQNCDEX;
                        this.cbotype.Items.Clear();
                        this.cbotype.Items.Add("By Date");
                        this.cbotype.Items.Add("By Month");
                        this.cbotype.Items.Add("ALL");
                        // This raises cbotype's change event, which b_Formloading suppresses.
                        this.cbotype.SelectedIndex = 0;

                        if (this.m_scNCDEXExpiries != null)
                        {
                            // Items are added in collection order, which keeps each combo index
                            // equal to the collection index of its raw value.
                            for (int i = 0; i <= (this.m_scNCDEXExpiries.Count - 1); i++)
                            {
                                // Expiries are stored as numbers and shown as dates, for example
                                // as "05-MAR-2014"-style upper-case text. The combo index must
                                // stay aligned with the collection.
                                this.cboExpiry.Items.Add(mdlCommon.N2D(mdlCommon.Conv2UInt(this.m_scNCDEXExpiries[i])).ToString("dd-MMM-yyyy").ToUpper());
                            }
                            if (this.m_scNCDEXExpiries.Count > 0)
                            {
                                // cboExpiry's handler has no loading guard, so selecting the first
                                // expiry sends a request during load.
                                this.cboExpiry.SelectedIndex = 0;
                            }
                        }
                        break;

                    // The combined position and margin views filter by client, so they show the
                    // client-code box. They hide the combined entries so no further combined view
                    // is opened from them.
                    case MessageCodes.MSGLISTCLIENTPOSITION:                    
                        this.xtbClientCode.Visible = true;
                        this.lblClientCode.Visible = true;
                        this.cmnuCombinedPosn.Visible = false;
                        this.cmnuCommodityMargin.Visible = false;
                        break;

                    case MessageCodes.MSGINDBROKEAGEPOSTJRNLELGMETRIC:
                        this.xtbClientCode.Visible = true;
                        this.lblClientCode.Visible = true;
                        this.cmnuCombinedPosn.Visible = false;
                        this.cmnuCommodityMargin.Visible = false;
                        break;

                    case MessageCodes.MSGCUSTOMREPORTSREQ:
                        pnlSpan.Visible = true;
                        // Configured reports replace the span panel's contents with parameter
                        // controls built from the menu table.
                        pnlSpan.Controls.Clear();
                        this.ShowControls();
                        // Sub-reports opened from the context menu set ReqOnLoad, so they fetch
                        // data as soon as they open.
                        if (this.m_ReqOnLoad)
                        {
                            this.ReqData();
                        }
                        break;

                    // Other views hide the client filter and offer both combined entries. Those
                    // entries read the client from the focused row's "Code" column.
                    default:
                        this.xtbClientCode.Visible = false;
                        this.lblClientCode.Visible = false;
                        this.cmnuCombinedPosn.Visible = true;
                        this.cmnuCommodityMargin.Visible = true;
                        break;
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
            this.b_Formloading = false;
        }

        private void btnRefresh_Click(object sender, EventArgs e)
        {
            // A manual refresh takes the same path as a timer tick.
            this.ReqData();
        }

        private void btnApply_Click(object sender, EventArgs e)
        {
            try
            {
                // Order matters: SetAutoRefresh reads the flag before it is toggled here.
                this.SetAutoRefresh();
                this.m_bAutoRefresh = !this.m_bAutoRefresh;
                // The labels follow the flag's new value, so after the first press the button
                // reads "Stop" and the label "Auto Refresh is On".
                this.btnApply.Text = this.m_bAutoRefresh ? "Stop" : "Start";
                this.lblMsg.Text = this.m_bAutoRefresh ? "Auto Refresh is On" : "Auto Refresh is Off";
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Runs on a thread-pool thread for each tick. ReqData moves itself onto the UI thread
        /// before reading any control.
        /// </summary>
        private void OnTimedEvent(object source, ElapsedEventArgs e)
        {
            try
            {
                this.ReqData();
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// MSGLISTCLIENTPOSITION is also a case in this form's Load handler, so an instance opened
        /// with this code shows the client-code box.
        /// </summary>
        private void cmnuCombinedPosn_Click(object sender, EventArgs e)
        {
            this.ReqndOpenForm(MessageCodes.MSGLISTCLIENTPOSITION);
        }

        /// <summary>
        /// Opens the margin view for the focused client with MSGINDBROKEAGEPOSTJRNLELGMETRIC, the
        /// other client-filtered case in the Load handler.
        /// </summary>
        private void cmnuCommodityMargin_Click(object sender, EventArgs e)
        {
            this.ReqndOpenForm(MessageCodes.MSGINDBROKEAGEPOSTJRNLELGMETRIC);
        }

        /// <summary>
        /// Also reached through the F5 shortcut set on this entry.
        /// </summary>
        private void cmnuRefresh_Click(object sender, EventArgs e)
        {
            this.ReqData();
        }

        /// <summary>
        /// Exports from the grid view, so the view's visible columns and formats drive the output.
        /// </summary>
        private void mnuSaveExcel_Click(object sender, EventArgs e)
        {
            try
            {
                new clsSaveAs().SaveExcelDevX(this.GridView1, "");
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// CSV export works from the grid control rather than the view.
        /// </summary>
        private void mnuSaveCSV_Click(object sender, EventArgs e)
        {
            try
            {
                clsSaveAs oSaveAs = new clsSaveAs();
                oSaveAs.SaveCSVDevXNew(this.grdCtrlRMSReport, "");
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        private void grdCtrlRMSReport_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Every expiry change sends a request, including the first selection made during load.
        /// </summary>
        private void cboExpiry_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.ReqData();
        }

        private void cbotype_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Changing the type index changes DataWithZero in the next request, so each change
            // after loading sends a new request.
            if (!this.b_Formloading)
            {
                this.ReqData();
            }
        }

        /// <summary>
        /// Re-enables the menu item that opened this window, so the same sub-report can be opened
        /// again. It then persists the grid layout to the path used at load.
        /// </summary>
        private void frmDevxReportsNew_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (this.m_ParentMenu != null)
                {
                    this.m_ParentMenu.Enabled = true;
                }
                // The flag is still true here, so SetAutoRefresh takes its stop branch and no tick
                // fires after the window closes. The flag is then cleared to match.
                if (this.m_bAutoRefresh)
                {
                    this.SetAutoRefresh();
                    this.m_bAutoRefresh = false;
                }
                // Saves the full layout of columns, widths, sorting and filters, which the next
                // window of the same view restores in its Load handler.
                this.GridView1.GridControl.MainView.SaveLayoutToXml(this.m_regKeyClPosn, OptionsLayoutBase.FullLayout);
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Adds a sum to the focused column's footer with two decimals, so 1234.5 and 10 show as
        /// "1,244.50". A missing focused column throws, and the exception is logged.
        /// </summary>
        private void cmnuShowTotal_Click(object sender, EventArgs e)
        {
            try
            {
                this.GridView1.FocusedColumn.SummaryItem.SummaryType = SummaryItemType.Sum;
                this.GridView1.FocusedColumn.SummaryItem.DisplayFormat = "{0:n2}";
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Only the default branch of ReqData calls this. Span requests leave the title and cursor
        /// unchanged.
        /// </summary>
        private void UpdateTitleStartRequest()
        {
            try
            {
                this.Text = this.Title + " : Data Requested.... ";
                this.Cursor = Cursors.WaitCursor;
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Called as a table starts loading into the grid, before the data source is replaced.
        /// </summary>
        private void UpdateTitlePopulatingData()
        {
            try
            {
                this.Text = this.Title + " : Populating Data.... ";
                this.Cursor = Cursors.WaitCursor;
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Restores the plain title and the normal cursor. It is used when data has been shown and
        /// before an error message box.
        /// </summary>
        private void UpdateTitlePopulateDone()
        {
            try
            {
                this.Text = this.Title;
                this.Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Must be called before m_bAutoRefresh is flipped. The flag still holds the old state
        /// here, so false means "start" and true means "stop".
        /// </summary>
        private void SetAutoRefresh()
        {
            try
            {
                if (!this.m_bAutoRefresh)
                {
                    // A timer is created only when none exists. The stop branch always nulls it,
                    // so each start uses a fresh timer.
                    if (this.m_objTimer == null)
                    {
                        this.m_objTimer = new System.Timers.Timer();
                    }
                    // The spinner is in minutes, with a minimum of 1. For example, 2 gives 2 * 60
                    // * 1000 = 120000 ms between requests.
                    this.m_objTimer.Interval = (double) mdlCommon.Conv2Int((this.NumUPDN_Interval.Value * new decimal(60)) * new decimal(1000));
                    // The interval is set before the timer is enabled, so the first tick waits a
                    // full period. Start repeats what Enabled already did.
                    this.m_objTimer.Enabled = true;
                    this.m_objTimer.AutoReset = true;
                    // The handler is attached once per new timer. Stopping discards the timer, so
                    // repeated Start/Stop does not stack handlers and fire several requests per
                    // tick.
                    this.m_objTimer.Elapsed += new ElapsedEventHandler(this.OnTimedEvent);
                    this.m_objTimer.Start();
                }
                else
                {
                    // Stopping disables and disposes the timer. The later property writes touch an
                    // object that is about to be dropped.
                    this.m_objTimer.Interval = 1.0;
                    this.m_objTimer.Enabled = false;
                    this.m_objTimer.Stop();
                    this.m_objTimer.Close();
                    this.m_objTimer.Dispose();
                    this.m_objTimer.AutoReset = false;
                    // Dropping the reference makes the next start create a fresh timer with no old
                    // Elapsed subscriptions.
                    this.m_objTimer = null;
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Opens the combined position or margin view for the focused row's client. The client is
        /// read from the "Code" column and the window's segment is attached.
        /// </summary>
        private void ReqndOpenForm(MessageCodes MsgCode)
        {
            try
            {
                // The client comes from the grid's "Code" column, not from the client-code box, so
                // it follows the focused row.
                string sVal = "";
                // Throws when no row is focused or the grid has no "Code" column. The exception is
                // caught and logged, and no form opens.
                sVal = mdlCommon.Conv2Str(this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle)["Code"]);
                ClientDataNEW argumentStructure = new ClientDataNEW();
                argumentStructure.Segment = this.m_Seg;
                argumentStructure.ClientCode = sVal;
                // The handler of OpenForm decides which window opens. Here only the client, the
                // segment and the target message code are supplied.
                this.OpenForm(argumentStructure, MsgCode);
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Maps a .NET type name, compared case-insensitively, or the tag "PERCENTAGE" to a display
        /// format. Other types keep the grid's default formatting.
        /// </summary>
        private void FormatDevXCol(GridColumn Col, string sFormat)
        {
            string sFormatType;
            try
            {
                if (Col != null)
                {
                    // Type names arrive in forms such as "System.Decimal", and upper-casing lets
                    // "SYSTEM.DECIMAL" match whatever the case.
                    sFormatType = sFormat.ToUpper();
                    if (sFormatType != null)
                    {
                        // Decimal columns get the amount format with group separators and two
                        // decimals.
                        if (sFormatType == "SYSTEM.DECIMAL")
                        {
                            Col.DisplayFormat.FormatType = FormatType.Numeric;
                            // In these format strings the part before ';' applies to positives and
                            // the part after to negatives. For example, -1234.5 shows as
                            // (1,234.50) and 1234.5 as 1,234.50.
                            Col.DisplayFormat.FormatString = this.g_AMTFORMAT;
                        }
                        else if (sFormatType == "SYSTEM.INT32")
                        {
                            // Only Int32 is matched. Int64, Double and other numeric types keep
                            // the grid's default format.
                            Col.DisplayFormat.FormatType = FormatType.Numeric;
                            Col.DisplayFormat.FormatString = this.g_NUMFORMAT;
                        }
                        else if (sFormatType == "PERCENTAGE")
                        {
                            // Only reached through the explicit "PERCENTAGE" tag, because no .NET
                            // type name maps here.
                            Col.DisplayFormat.FormatType = FormatType.Numeric;
                            Col.DisplayFormat.FormatString = this.g_PERFORMAT;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Sends the NCDEX latest-span request only for the RMSnONnFOR view, and only with a valid
        /// expiry and type selection.
        /// </summary>
        private void CurrencyCommLatestSPANReq()
        {
            try
            {
                long nExpiry;
                // Any other view makes this method do nothing.
                if (this.m_ReportView == eReportViewType.RMSnONnFOR)
                {
                    if ((this.cboExpiry.SelectedIndex != -1) && (this.cbotype.SelectedIndex != -1))
                    {
                        nExpiry = mdlCommon.Conv2Lng(this.m_scNCDEXExpiries[this.cboExpiry.SelectedIndex]);
                        // A value of -1 counts as no valid expiry, and nothing is sent.
                        if (nExpiry != -1L)
                        {
                            ClientDataNEW argumentStructure = new ClientDataNEW();
                            argumentStructure.Expiry = nExpiry;
                            // The type combo's index is sent as it stands: 0 By Date, 1 By Month,
                            // 2 ALL.
                            argumentStructure.DataWithZero = this.cbotype.SelectedIndex;
                            this.ReportReq(argumentStructure, this.m_MsgCode);
                            // A specific expiry applies only to "By Date" (index 0), so the expiry
                            // combo is disabled for By Month and ALL.
                            this.cboExpiry.Enabled = argumentStructure.DataWithZero == 0;
                            // Logged only after a request has actually been raised.
                            this.ShowActivity(DateTime.Now.TimeOfDay.ToString() + ": NCDEX Latest SPAN Request");
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        private void RestoreLayoutXML(string sLayoutName)
        {
            try
            {
                GridView oView = new GridView();
                if (oView.Columns.Count > 0)
                {
                    this.GridView1.GridControl.MainView.RestoreLayoutFromXml(sLayoutName, OptionsLayoutBase.FullLayout);
                }
                // Loads the full saved layout into the main view from the given file path. Any
                // exception is logged, and the grid keeps its current layout.
                this.GridView1.GridControl.MainView.RestoreLayoutFromXml(sLayoutName, OptionsLayoutBase.FullLayout);
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Builds the parameter controls and child menu entries for the configured report whose
        /// code matches m_iReportCode. If no row matches, indexing the empty result throws, and the
        /// exception is only logged.
        /// </summary>
        private void ShowControls()
        {
            try
            {
                // For example, report code 105 gives the filter "reportcode=105", which matches
                // rows in the menu table whose reportcode column equals 105.
                DataRow[] drRows = this.m_menuDt.Select("reportcode=" + this.m_iReportCode);
                if (drRows != null)
                {
                    string sReportDesc = drRows[0]["ReportDesc"].ToString();
                    string sReportParam = drRows[0]["Reportparam"].ToString();
                    // Removes any controls left in the panel, so the generated parameter controls
                    // are its only contents.
                    this.pnlSpan.Controls.Clear();
                    // Configured reports take their inputs from the generated controls, so the
                    // client-code filter is hidden, and ReqData then leaves the client code out of
                    // the request.
                    this.xtbClientCode.Visible = false;
                    this.lblClientCode.Visible = false;
                    // Builds the parameter controls from the report's parameter text inside the
                    // span panel, one pixel below its top, pre-filled from the parent's row.
                    // ReqData later reads them back through getQry.
                    new clsUtil().CreateControls(this.pnlSpan, sReportParam, this.pnlSpan.Top + 1, this.CurrentRow);
                    // Child reports become entries in this window's own context menu, after the
                    // fixed entries.
                    this.CreateMenus(this.cmnuDevXReport, this.m_iReportCode, this.m_menuDt);
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Adds one context-menu entry per row whose parentid equals the report code. Each entry's
        /// Tag holds "ReportCode~Seg", which mnuDynamicMenuClick splits.
        /// </summary>
        public void CreateMenus(ContextMenuStrip cmnu, int iReportCode, DataTable dt)
        {
            try
            {
                // Child rows name this report as their parent. For report 105 the filter is
                // "parentid=105", and no matching rows means no entries are added.
                DataRow[] drRows = dt.Select("parentid=" + iReportCode);
                foreach (DataRow dr in drRows)
                {
                    // Add(string) returns the new item. Its Name and Text are set from the same
                    // row.
                    ToolStripItem oItem = cmnu.Items.Add(dr["displayTitle"].ToString());
                    oItem.Name = dr["displayName"].ToString();
                    oItem.Text = dr["displayTitle"].ToString();
                    // For example, report 105 in segment 3 gives the Tag "105~3".
                    oItem.Tag = dr["ReportCode"].ToString() + "~" + dr["Seg"].ToString();
                    // Every dynamic entry shares one handler, which tells entries apart only by
                    // Tag.
                    oItem.Click += new EventHandler(this.mnuDynamicMenuClick);
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Opens a sub-report as a modal owned window. Ownership lets PopulateData forward the
        /// child's table from this window.
        /// </summary>
        private void mnuDynamicMenuClick(object sender, EventArgs e)
        {
            try
            {
                ToolStripMenuItem owner = (ToolStripMenuItem) sender;
                // For example, "105~3" splits into "105" and "3". A Tag without '~' leaves one
                // part, so the next line throws and the exception is logged.
                string[] sTagParts = owner.Tag.ToString().Split(new char[] { '~' });
                // The segment is the second Tag field, converted through short to the enum.
                ExchSegment eSeg = (ExchSegment) ((short) mdlCommon.Conv2Int(sTagParts[1]));
                // The first Tag field becomes the child's report code, which its PopulateData and
                // getProcName use.
                int iReportCode = mdlCommon.Conv2Int(sTagParts[0]);
                // Every sub-report uses the VWDYNAMICMENUS view, so they all share one layout
                // file. The custom-reports code sends each one through the configured branch of
                // its Load handler.
                frmDevxReportsNew frmSubReport = new frmDevxReportsNew(this.m_sLoginID, eReportViewType.VWDYNAMICMENUS, MessageCodes.MSGCUSTOMREPORTSREQ, eSeg, iReportCode);
                // Owning the child puts it in OwnedForms, which PopulateData walks to forward
                // tables.
                base.AddOwnedForm(frmSubReport);
                frmSubReport.ParentMenu = owner;
                frmSubReport.menuDt = this.m_menuDt;
                // The entry stays disabled until the child's FormClosing re-enables it through
                // ParentMenu.
                owner.Enabled = false;
                // The child requests its data during its own Load handler.
                frmSubReport.ReqOnLoad = true;
                // Setting Title also sets the child's window text to the menu entry's label.
                frmSubReport.Title = owner.Text;
                // The focused row is handed to the child, which can use it to pre-fill its
                // parameter controls.
                frmSubReport.CurrentRow = this.GridView1.GetDataRow(this.GridView1.FocusedRowHandle);
                frmSubReport.FormClosed += new FormClosedEventHandler(this.DynamicMenusFormClosed);
                // The child's requests and activity go through this window's handlers, so the
                // owner only needs to handle the top-level window's events.
                frmSubReport.ReportReq += new DgReportReq(this.DynamicMenusFormReportReq);
                frmSubReport.ShowActivity += new DgShowActivity(this.DynamicMenusFormShowActivity);
                // ShowDialog blocks here until the child closes. It runs its own message loop, so
                // tables marshalled to this window through Invoke are still forwarded to the
                // child.
                frmSubReport.ShowDialog();
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        private void DynamicMenusFormClosed(object sender, EventArgs e)
        {
        }

        private void DynamicMenusFormOpenForm(object sender, EventArgs e)
        {
            try
            {
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// The child's request is relayed through this window's ReportReq. It is sent with this
        /// window's message code, not the code passed in.
        /// </summary>
        private void DynamicMenusFormReportReq(ClientDataNEW ReqStru, MessageCodes MsgCode)
        {
            try
            {
                // The request structure is passed on as built by the child, including its
                // ReportNo, query string and procedure name.
                this.ReportReq(ReqStru, this.m_MsgCode);
                this.ShowActivity(DateTime.Now.TimeOfDay.ToString() + ":  Report Request");
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        private void DynamicMenusFormShowActivity(string Msg)
        {
            // Child activity text is passed up unchanged.
            this.ShowActivity(Msg);
        }

        /// <summary>
        /// Entry point for returned report tables, possibly called off the UI thread. It marshals
        /// itself onto the UI thread first. A table is shown here only when its report code matches
        /// this window's code. Otherwise it is passed to every owned frmDevxReportsNew, so a
        /// sub-report opened from the context menu gets its data through its parent.
        /// </summary>
        public void PopulateData(DataTable dt, int iReportCode = 0)
        {
            try
            {
                // Grid and title updates must run on the thread that created the form, so a call
                // from another thread re-enters this method through Invoke with the same
                // arguments.
                if (base.InvokeRequired)
                {
                    dg_PopulateData dgPopulate = new dg_PopulateData(this.PopulateData);
                    base.Invoke(dgPopulate, new object[] { dt, iReportCode });
                }
                else if (this.m_iReportCode == iReportCode)
                {
                    // The footer is shown so that column summaries chosen through the summary menu
                    // have a place to appear.
                    this.GridView1.OptionsView.ShowFooter = true;
                    this.UpdateTitlePopulatingData();
                    // The new table replaces the previous one, so each refresh shows only the
                    // latest response.
                    this.grdCtrlRMSReport.DataSource = dt;
                    this.grdCtrlRMSReport.RefreshDataSource();
                    int iCol = 0;
                    // Columns are matched by position, which assumes the grid built its columns in
                    // the same order as the table. An index is formatted only when the grid has a
                    // column there, so a restored layout with fewer columns does not throw.
                    while (iCol < dt.Columns.Count)
                    {
                        Console.WriteLine(dt.Columns[iCol].ColumnName + " -- " + dt.Columns[iCol].DataType.ToString());
                        if (this.GridView1.Columns.Count > iCol)
                        {
                            this.FormatDevXCol(this.GridView1.Columns[iCol], dt.Columns[iCol].DataType.ToString());
                            // Lets the user pick a summary, such as a sum, from the column's
                            // footer menu.
                            this.GridView1.Columns[iCol].AllowSummaryMenu = true;
                        }
                        iCol++;
                    }
                    // These two columns hold ratios that arrive as plain numbers. They are
                    // re-formatted as percentages after the type-based pass so that pass does not
                    // override them. A missing column comes back null and FormatDevXCol ignores
                    // it.
                    this.FormatDevXCol(this.GridView1.Columns["TotalMgnPerc"], "PERCENTAGE");
                    this.FormatDevXCol(this.GridView1.Columns["M2MPERC"], "PERCENTAGE");
                    // Column resizing is allowed, and BestFitColumns below sets the starting
                    // widths.
                    this.GridView1.OptionsCustomization.AllowColumnResizing = true;
                    // Runs after the display formats are set, so widths fit the formatted text,
                    // such as "(1,234.50)", rather than the raw values.
                    this.GridView1.BestFitColumns();
                    // The auto-filter row is shown again after each load, in case a restored
                    // layout turned it off.
                    this.GridView1.OptionsView.ShowAutoFilterRow = true;
                    this.UpdateTitlePopulateDone();
                    if (this.GridView1.Columns.Count > 0)
                    {
                        int iColumn = 0;
                        while (iColumn < (this.GridView1.Columns.Count - 1))
                        {
                            // Columns named CLIENTCODE, in any case, keep their edit setting.
                            // Every other column the loop reaches is locked.
                            if (this.GridView1.Columns[iColumn].FieldName.ToUpper() != "CLIENTCODE")
                            {
                                this.GridView1.Columns[iColumn].OptionsColumn.AllowEdit = false;
                            }
                            iColumn++;
                        }
                    }
                    // Marks the end of a load with the view name in the activity log.
                    this.ShowActivity(DateTime.Now.TimeOfDay.ToString() + ": Data Complete --> " + this.m_ReportView.ToString());
                    if (this.m_bAutoRefresh)
                    {
                        // Records when the last auto-refreshed data arrived. ReqData writes the
                        // request time to the same label.
                        this.lblMsg.Text = " Last Auto Refresh : " + DateTime.Now.ToString("HH:mm:ss");
                    }
                }
                else
                {
                    // Forwarding is by type name, so every owned report window receives the table.
                    // Each one then applies the same report-code check to itself.
                    foreach (Form frm in base.OwnedForms)
                    {
                        // For example, a child's type name "frmDevxReportsNew" upper-cases to the
                        // compared text, so only report windows receive the table.
                        if (frm.GetType().Name.ToUpper() == "FRMDEVXREPORTSNEW")
                        {
                            frmDevxReportsNew frmReport = (frmDevxReportsNew) frm;
                            // The child runs this same method, so a report code that does not
                            // match it either is passed on to its own owned windows, reaching
                            // nested sub-reports.
                            frmReport.PopulateData(dt, iReportCode);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Builds and sends the request for the current report. Buttons, combo changes and the
        /// auto-refresh timer all call it. Timer ticks arrive on a thread-pool thread, so the call
        /// is sent back to the UI thread before any control is read.
        /// </summary>
        private void ReqData()
        {
            try
            {
                if (base.InvokeRequired)
                {
                    dg_ReqData dgReqData = new dg_ReqData(this.ReqData);
                    base.Invoke(dgReqData, null);
                }
                else
                {
                    // The three span views share one expiry-based request. Every other view,
                    // configured reports included, takes the default branch.
                    switch (this.m_ReportView)
                    {
                        case eReportViewType.RMSnONnFOR:
                        case eReportViewType.RMSnFNnbeforFOR:
                        case eReportViewType.RMSCOMMnFOR:
                            // Stays false when the expiry combo is visible but has no valid
                            // selection, so nothing is sent and the title is unchanged.
                            bool bSend = false;
                            // -1 means "no expiry". It is sent as is when the expiry combo is
                            // hidden, as for the latest-span and currency position views.
                            long nExpiry = -1L;
                            if (this.cboExpiry.Visible)
                            {
                                if (this.cboExpiry.SelectedIndex != -1 && this.cbotype.SelectedIndex != -1)
                                {
                                    // The combo was filled in the same order as m_scNCDEXExpiries,
                                    // so the selected index also indexes the raw expiry value in
                                    // the collection.
                                    nExpiry = mdlCommon.Conv2Lng(this.m_scNCDEXExpiries[this.cboExpiry.SelectedIndex]);
                                    if (nExpiry != -1L)
                                    {
                                        bSend = true;
                                    }
                                }
                            }
                            else
                            {
                                // A hidden expiry combo never blocks sending, so these views
                                // request with the -1 expiry.
                                bSend = true;
                            }
                            if (bSend)
                            {
                                ClientDataNEW stUDPReport = new ClientDataNEW();
                                // Holds the raw value from m_scNCDEXExpiries, not the date text
                                // shown in the combo.
                                stUDPReport.Expiry = nExpiry;
                                // The type combo's index is sent as is: 0 is By Date, 1 is By
                                // Month, 2 is ALL. Reordering the combo items changes what the
                                // server receives.
                                stUDPReport.DataWithZero = this.cbotype.SelectedIndex;
                                // The segment is included so the activity text and the server
                                // request name the same segment.
                                stUDPReport.Segment = this.m_Seg;
                                this.ReportReq(stUDPReport, this.m_MsgCode);
                                // The activity text includes the segment's enum name, for example
                                // ": None Latest SPAN Request" for a window opened without a
                                // segment.
                                this.ShowActivity(DateTime.Now.TimeOfDay.ToString() + ": " + this.m_Seg.ToString() + " Latest SPAN Request");
                            }
                            break;

                        default:
                            // Fixed and configured reports carry the login, segment and report
                            // number.
                            ClientDataNEW argumentStructure = new ClientDataNEW();
                            argumentStructure.LoginID = this.m_sLoginID;
                            argumentStructure.Segment = this.m_Seg;
                            argumentStructure.ReportNo = this.m_iReportCode;
                            // Report code 0 means a fixed report. Only configured reports send the
                            // parameter query built from the generated controls and the procedure
                            // name from the menu table.
                            if (this.m_iReportCode != 0)
                            {
                                clsUtil oUtil = new clsUtil();
                                // The query string is read from the controls that ShowControls
                                // generated in the span panel.
                                argumentStructure.QryStr = oUtil.getQry(this.pnlSpan);
                                // An empty procedure name is sent when the menu table has no row
                                // for this code.
                                argumentStructure.ProcName = this.getProcName();
                            }
                            // The client code is sent only when the box is visible, so views that
                            // hide it never filter by a stale value.
                            if (this.xtbClientCode.Visible)
                            {
                                argumentStructure.ClientCode = this.xtbClientCode.Text;
                            }
                            // The title shows the busy suffix and a wait cursor until PopulateData
                            // or ShowErrMsg restores them.
                            this.UpdateTitleStartRequest();
                            this.ReportReq(argumentStructure, this.m_MsgCode);
                            break;
                    }
                    // Runs after both branches, so the label changes even when the span branch
                    // sent nothing.
                    if (this.m_bAutoRefresh)
                    {
                        this.lblMsg.Text = " Auto Refresh : " + DateTime.Now.ToString("HH:mm:ss");
                    }
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Returns the stored procedure name for the current report code, or an empty string when
        /// the menu table has no matching row.
        /// </summary>
        private string getProcName()
        {
            string sProcName = "";
            try
            {
                // Uses the same "reportcode=" filter as ShowControls, so both read the same menu
                // row.
                DataRow[] drRows = this.m_menuDt.Select("reportcode=" + this.m_iReportCode);
                if ((drRows != null) && (drRows.Length > 0))
                {
                    sProcName = drRows[0]["ProcName"].ToString();
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
            return sProcName;
        }

        /// <summary>
        /// Shown on the UI thread. The title and cursor are restored first, so the busy state does
        /// not remain after a failed request.
        /// </summary>
        public void ShowErrMsg(string sMsg)
        {
            try
            {
                if (base.InvokeRequired)
                {
                    dg_ShowErrMsg dgShowErrMsg = new dg_ShowErrMsg(this.ShowErrMsg);
                    base.Invoke(dgShowErrMsg, new object[] { sMsg });
                }
                else
                {
                    // Restores the title and cursor before the message box, because the box blocks
                    // until it is dismissed.
                    this.UpdateTitlePopulateDone();
                    // The text is trimmed before display. A null message throws, and the exception
                    // is logged.
                    MessageBox.Show(sMsg.Trim());
                    // Sets the cursor again after the box closes.
                    this.Cursor = Cursors.Default;
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Only marshals to the UI thread. The UI-thread branch does nothing with the count.
        /// </summary>
        public void DisplayCounter(int iCounter)
        {
            try
            {
                if (base.InvokeRequired)
                {
                    dg_DisplayCounter dgDisplayCounter = new dg_DisplayCounter(this.DisplayCounter);
                    base.Invoke(dgDisplayCounter, new object[] { iCounter });
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Only the first entry of the response is used. Its expiry field is converted as a date
        /// and time for the last-span label.
        /// </summary>
        public void NCDEXPopulateFiledetail(ArrayList alTradesResp)
        {
            try
            {
                if (base.InvokeRequired)
                {
                    dg_NCDEXPopulateFiledetail dgPopulateFiledetail = new dg_NCDEXPopulateFiledetail(this.NCDEXPopulateFiledetail);
                    base.Invoke(dgPopulateFiledetail, new object[] { alTradesResp });
                }
                else
                {
                    // Only index 0 is read. An empty list throws, and the exception is logged with
                    // the label unchanged.
                    stUploadFileDetails stDetails = (stUploadFileDetails) alTradesResp[0];
                    // The "hh" and "tt" format codes give a 12-hour clock with an AM/PM marker.
                    string sDate = mdlCommon.N2D(mdlCommon.Conv2UInt(stDetails.Expiry.ToString())).ToString("dd-MMM-yyyy hh:mm:ss tt").Trim();
                    this.lblLastSpan.Text = "Last SPAN :- " + stDetails.FileName.Trim() + "     Date :- " + sDate.Trim();
                }
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        private void cmnuAddCol_Click(object sender, EventArgs e)
        {
            // Name and type stay empty unless the dialog returns OK.
            string sColumName = string.Empty;
            string sDataType = string.Empty;
            frmColumn ofrmColumn = new frmColumn();
            if (ofrmColumn.ShowDialog() == DialogResult.OK)
            {
                sColumName = ofrmColumn.ColName;
                sDataType = ofrmColumn.DataType;
            }
            ofrmColumn = null;
            // Cancelling the dialog also leaves the name empty, so the prompt appears in that case
            // too.
            if (sColumName == "")
            {
                MessageBox.Show(" Please enter proper Column name");
            }
        }

        protected override void Dispose(bool disposing)
        {
            // The components container holds the context menu and the client-code box, which are
            // disposed with it here.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each of these delegates matches the signature of the method it wraps, so Invoke can run
        /// that method again on the UI thread with the same arguments.
        /// </summary>
        private delegate void dg_DisplayCounter(int iCounter);

        private delegate void dg_NCDEXPopulateFiledetail(ArrayList alTradesResp);

        /// <summary>
        /// PopulateData's signature, used to re-enter it through Invoke with the table and its
        /// report code.
        /// </summary>
        private delegate void dg_PopulateData(DataTable dt, int iReportCode);

        private delegate void dg_ReqData();

        private delegate void dg_ShowErrMsg(string sMsg);
    }
}
