using System;

namespace xHawkeyeClientUtil
{
	/// <summary>
	/// Asks for the name and data type of a column to add to a report grid
	/// (frmDevxReportsNew's Add Column menu). OK returns DialogResult.OK with both read back.
	/// </summary>
	public partial class frmColumn
	{
		public string ColName
		{
			get { return txtColName.Text.Trim(); }
		}

		public string DataType
		{
			get { return ClassLibrary.mdlCommon.Conv2Str(cmbDataType.SelectedItem); }
		}

		public frmColumn()
		{
			InitializeComponent();
			cmbDataType.Properties.Items.AddRange(new object[] { "String", "Int32", "Double", "DateTime" });
			cmbDataType.SelectedIndex = 0;
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			this.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.Close();
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.Close();
		}
	}
}
