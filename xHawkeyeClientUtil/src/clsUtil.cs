/*
 * Builds a row of input controls on a panel from a template string, then reads the entered values
 * back as a query string. CreateControls splits the template on '~' and then around <<...>>
 * placeholders. Plain text becomes an auto-sized Label, and a placeholder becomes a TextBox or
 * ComboBox named with a txt or cmb prefix. getQry walks the panel's controls, strips that
 * three-letter prefix and joins name|text pairs with '~', so it depends on the names
 * CreateControls gives. getValue reads a DataRow column by case-insensitive name. Exceptions are
 * logged through mdlCommon.ErrorLog rather than thrown.
 */
using DevExpress.XtraEditors;
using System;
using System.Windows.Forms;
using System.Data;
using ClassLibrary;

namespace xHawkeyeClientUtil
{
    class clsUtil
    {
        /// <summary>
        /// Places the generated controls at the same Top as cmb1, so they line up with that combo
        /// box.
        /// </summary>
        public void CreateControls(Panel pnl, string filt, ComboBoxEdit cmb1)
        {
            try
            {
                this.CreateControls(pnl, filt, cmb1.Top, null);

            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }
        public void CreateControls(Panel pnl, string filt, int iTop, DataRow dr)
        {
            try
            {
                // All segments are laid out on one line, because ileft is not reset between them.
                string[] splData = filt.Split('~');
                int ileft = 10;
                foreach (string eachctrl in splData)
                {
                    // The capturing group makes Regex.Split keep each placeholder as its own
                    // token. Example: From<<TEXTBOX|From>>To yields From, <<TEXTBOX|From>> and To.
                    // A placeholder at the very start gives a leading empty string, which the
                    // label branch skips.
                    string[] splStrParameter = System.Text.RegularExpressions.Regex.Split(eachctrl, "(<<.*?>>)");
                    if (splStrParameter != null && splStrParameter.Length > 0)
                    {
                        foreach (string OnlyParam in splStrParameter)
                        {
                            if (OnlyParam.StartsWith("<<"))
                            {
                                // Fields split on '|': [0] kind (TEXTBOX or COMBOBOX, in any
                                // case), [1] name suffix, [2] comma-separated combo items, [3]
                                // initial value, [4] 1 to disable. Other kinds add nothing. A
                                // textbox needs at least two fields and a combo box three; fewer
                                // throw IndexOutOfRangeException, which the outer catch logs, and
                                // no further controls are built.
                                string sParam = OnlyParam.Replace("<<", "").Replace(">>", "");
                                string[] sParamProp = sParam.Split('|');
                                if (sParamProp != null && sParamProp.Length > 0)
                                {
                                    if (sParamProp[0].ToUpper() == "TEXTBOX")
                                    {
                                        TextBox txt = new TextBox();
                                        txt.Name = "txt" + sParamProp[1];
                                        string sValue = "";
                                        bool bEnable = true;
                                        if (sParamProp.Length >= 4)
                                            sValue = sParamProp[3];
                                        txt.Text = sValue;

                                        if (sParamProp.Length >= 5)
                                            bEnable = (sParamProp[4] == "1" ? false : true);

                                        txt.Visible = true;
                                        txt.Text = sValue;
                                        txt.Enabled = bEnable;
                                        pnl.Controls.Add(txt);
                                        txt.Left = ileft;
                                        txt.Top = iTop;
                                        // Each control moves the next one right by its own width
                                        // plus a 2-pixel gap, starting from 10.
                                        ileft = ileft + txt.Width + 2;
                                    }
                                    else if (sParamProp[0].ToUpper() == "COMBOBOX")
                                    {
                                        ComboBox cmbBox = new ComboBox();
                                        cmbBox.Name = "cmb" + sParamProp[1];
                                        cmbBox.Text = "";
                                        // Items are split on commas without trimming, so A, B adds
                                        // an item with a leading space.
                                        string[] str = sParamProp[2].Split(',');
                                        foreach (string s in str)
                                        {
                                            cmbBox.Items.Add(s);
                                        }
                                        string sValue = "";
                                        cmbBox.Visible = true;
                                        bool bEnable = true;
                                        if (sParamProp.Length >= 4)
                                            sValue = sParamProp[3];

                                        // The initial value is selected only if it matches an item
                                        // exactly. An unmatched value leaves the combo box with no
                                        // selection and empty text.
                                        if (sValue != "")
                                        {
                                            for (int i = 0; i < cmbBox.Items.Count; i++)
                                            {
                                                if (cmbBox.Items[i].ToString() == sValue)
                                                {
                                                    cmbBox.SelectedIndex = i;
                                                    break;
                                                }
                                            }
                                        }

                                        if (sParamProp.Length >= 5)
                                            bEnable = (sParamProp[4] == "1" ? false : true);


                                        cmbBox.Enabled = bEnable;
                                        cmbBox.Visible = true;
                                        pnl.Controls.Add(cmbBox);
                                        cmbBox.Left = ileft;
                                        cmbBox.Top = iTop;
                                        ileft = ileft + cmbBox.Width + 2;
                                    }
                                }
                            }
                            else
                            {
                                if (OnlyParam != "")
                                {
                                    Label lblText = new Label();
                                    // The label's name is built from its text, so two labels with
                                    // the same text share a name.
                                    lblText.Name = "lbl" + OnlyParam;
                                    lblText.Text = OnlyParam;
                                    lblText.Visible = true;
                                    lblText.AutoSize = true;
                                    pnl.Controls.Add(lblText);
                                    lblText.Left = ileft;
                                    lblText.Top = iTop;
                                    ileft = ileft + lblText.Width + 2;
                                }
                            }
                            // Set after every token, so the panel ends as wide as the last
                            // control's right edge plus the 2-pixel gap.
                            pnl.Width = ileft;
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
        /// Returns the column's value as text. The result is an empty string when dr is null, when
        /// no column matches name ignoring case, or when the value is DBNull.
        /// </summary>
        public string getValue(DataRow dr, string name)
        {
            string sValue = "";
            try
            {
                if (dr != null)
                {
                    for (int i = 0; i <= dr.Table.Columns.Count - 1; i++)
                    {
                        if (dr.Table.Columns[i].ToString().ToUpper() == name.ToUpper())
                        {
                            sValue = dr[name].ToString();
                            break;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
            return sValue;
        }

        /// <summary>
        /// Reads back every visible TextBox and ComboBox in pnl.Controls order, taking the name
        /// after its three-letter prefix. Example: txtFrom holding 1 and cmbType showing A give
        /// From|1~Type|A. Labels, hidden controls and controls whose type name differs, including
        /// DevExpress editors, are skipped.
        /// </summary>
        public string getQry(Panel pnl)
        {
            string sQury = "";
            try
            {
                foreach (Control ctrl in pnl.Controls)
                {

                    if (ctrl.Visible == true && ctrl.GetType().Name.ToUpper() == "TEXTBOX")
                    {
                        sQury = sQury + ctrl.Name.Substring(3) + "|" + ctrl.Text + "~";
                    }
                    else if (ctrl.Visible == true && ctrl.GetType().Name.ToUpper() == "COMBOBOX")
                    {
                        sQury = sQury + ctrl.Name.Substring(3) + "|" + ctrl.Text + "~";
                    }
                }
                // Drops the trailing '~' after the last pair. A string of two characters or fewer,
                // such as |~ from a control named just txt with empty text, is returned as is.
                if (sQury.Length > 2)
                    sQury = sQury.Substring(0, sQury.Length - 1);
            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
            return sQury;
        }
    }
}
