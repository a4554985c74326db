namespace xHawkeyeClientUtil
{
	public partial class frmColumn : DevExpress.XtraEditors.XtraForm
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
			this.lblColName = new DevExpress.XtraEditors.LabelControl();
			this.txtColName = new DevExpress.XtraEditors.TextEdit();
			this.lblDataType = new DevExpress.XtraEditors.LabelControl();
			this.cmbDataType = new DevExpress.XtraEditors.ComboBoxEdit();
			this.btnOK = new DevExpress.XtraEditors.SimpleButton();
			this.btnCancel = new DevExpress.XtraEditors.SimpleButton();
			this.SuspendLayout();
			// 
			// lblColName
			// 
			this.lblColName.Location = new System.Drawing.Point(12, 15);
			this.lblColName.Name = "lblColName";
			this.lblColName.Size = new System.Drawing.Size(70, 13);
			this.lblColName.Text = "Column Name";
			// 
			// txtColName
			// 
			this.txtColName.Location = new System.Drawing.Point(95, 12);
			this.txtColName.Name = "txtColName";
			this.txtColName.Size = new System.Drawing.Size(150, 20);
			this.txtColName.TabIndex = 0;
			// 
			// lblDataType
			// 
			this.lblDataType.Location = new System.Drawing.Point(12, 41);
			this.lblDataType.Name = "lblDataType";
			this.lblDataType.Size = new System.Drawing.Size(70, 13);
			this.lblDataType.Text = "Data Type";
			// 
			// cmbDataType
			// 
			this.cmbDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbDataType.Location = new System.Drawing.Point(95, 38);
			this.cmbDataType.Name = "cmbDataType";
			this.cmbDataType.Size = new System.Drawing.Size(150, 20);
			this.cmbDataType.TabIndex = 1;
			// 
			// btnOK
			// 
			this.btnOK.Location = new System.Drawing.Point(95, 70);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(70, 23);
			this.btnOK.TabIndex = 2;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(175, 70);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(70, 23);
			this.btnCancel.TabIndex = 3;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// frmColumn
			// 
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnCancel;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(260, 105);
			this.Controls.Add(this.lblColName);
			this.Controls.Add(this.txtColName);
			this.Controls.Add(this.lblDataType);
			this.Controls.Add(this.cmbDataType);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmColumn";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Add Column";
			this.ResumeLayout(false);
		}

		internal DevExpress.XtraEditors.LabelControl lblColName;
		internal DevExpress.XtraEditors.TextEdit txtColName;
		internal DevExpress.XtraEditors.LabelControl lblDataType;
		internal DevExpress.XtraEditors.ComboBoxEdit cmbDataType;
		internal DevExpress.XtraEditors.SimpleButton btnOK;
		internal DevExpress.XtraEditors.SimpleButton btnCancel;
	}
}
