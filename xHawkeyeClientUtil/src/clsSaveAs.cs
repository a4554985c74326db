/*
 * Exports a DevExpress grid to a file the user picks in a save dialog. Two overloads write .xlsx
 * through the grid's own XLSX export, and a third writes the grid's DataTable as CSV text through
 * clsWriteLog, quoting each field with CsvField. Every method creates the FileData folder under
 * the application's startup path, opens the dialog there and shows a message box with the saved
 * location on success. Any exception goes to mdlCommon.ErrorLog instead of reaching the caller.
 * The methods share no state, so they can be called in any order.
 */
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraPrinting;
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using ClassLibrary;

namespace xHawkeyeClientUtil
{
    /// <summary>
    /// Holds no fields; each call builds its own dialog and export options.
    /// </summary>
    class clsSaveAs
    {
        /// <summary>
        /// Saves the grid control as one .xlsx sheet with grid lines and without hyperlinks. All of
        /// the work, the export included, sits inside the empty-sFlPath branch, so a caller that
        /// passes a path gets no dialog and no file.
        /// </summary>
        public void SaveExcelDevX(GridControl grdCtrlRMSReport, string sFlPath = "")
        {
            try
            {
                SaveFileDialog saveAsFile = new SaveFileDialog();
                string sDIR = Application.StartupPath + "\\FileData";
                if (sFlPath == "")
                {
                    saveAsFile.InitialDirectory = sDIR;
                    // The folder is created before the dialog is shown, so the initial directory
                    // exists when the dialog opens.
                    if (!Directory.Exists(sDIR))
                        Directory.CreateDirectory(sDIR);
                    saveAsFile.DefaultExt = ".xlsx";
                    saveAsFile.Title = "Save As Excel";
                    saveAsFile.Filter = "Excel files (*.xlsx)|*.xlsx";

                    // On Cancel, sFlPath stays empty and the export block below is skipped.
                    if (saveAsFile.ShowDialog() == DialogResult.OK)
                        sFlPath = saveAsFile.FileName;

                    // The export runs only when the dialog returned a file; an existing file is
                    // overwritten once the dialog has confirmed it.
                    if (sFlPath != "")
                    {
                        XlsxExportOptions o = new XlsxExportOptions();
                        o.ExportHyperlinks = false;
                        o.ShowGridLines = true;
                        // SingleFile puts the whole grid in one workbook instead of splitting it
                        // by page.
                        o.ExportMode = XlsxExportMode.SingleFile;
                        grdCtrlRMSReport.ExportToXlsx(saveAsFile.FileName, o);
                        MessageBox.Show(" File Saved. Location:" + saveAsFile.FileName);
                    }
                }

            }
            catch (Exception ex)
            {
                // Any exception from the dialog, folder creation or export is logged and
                // swallowed; the caller gets no signal and no success message appears.
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Overload for a GridView. It sizes columns to their content, makes the print layout fit
        /// the page width and removes the format conditions before exporting. Like the GridControl
        /// overload, it writes nothing unless sFlPath is empty.
        /// </summary>
        public void SaveExcelDevX(GridView grdCtrlRMSReport, string sFlPath = "")
        {
            try
            {
                grdCtrlRMSReport.BestFitColumns();
                SaveFileDialog saveAsFile = new SaveFileDialog();
                string sDIR = Application.StartupPath + "\\FileData";
                if (sFlPath == "")
                {
                    saveAsFile.InitialDirectory = sDIR;
                    if (!Directory.Exists(sDIR))
                        Directory.CreateDirectory(sDIR);
                    saveAsFile.DefaultExt = ".xlsx";
                    saveAsFile.Title = "Save As Excel";
                    saveAsFile.Filter = "Excel files (*.xlsx)|*.xlsx";

                    if (saveAsFile.ShowDialog() == DialogResult.OK)
                        sFlPath = saveAsFile.FileName;

                    if (sFlPath != "")
                    {
                        XlsxExportOptions o = new XlsxExportOptions();
                        o.ExportHyperlinks = false;
                        o.ShowGridLines = true;
                        o.ExportMode = XlsxExportMode.SingleFile;
                        grdCtrlRMSReport.BestFitColumns();
                        grdCtrlRMSReport.OptionsPrint.AutoWidth = true;
                        // Clearing is lasting for this view: conditional formatting is also gone
                        // on screen after the export and is not restored here.
                        grdCtrlRMSReport.FormatConditions.Clear();
                        // Value mode exports the underlying cell values instead of the text shown
                        // in the grid, so numbers and dates keep their types in the workbook.
                        o.TextExportMode = TextExportMode.Value;
                        if (grdCtrlRMSReport == null)
                            mdlCommon.ErrorLog("      grdCtrlRMSReport is nothing");
                        else
                            mdlCommon.ErrorLog("      grdCtrlRMSReport is not nothing");
                        if (o == null)
                            mdlCommon.ErrorLog("      o is nothing");
                        else
                            mdlCommon.ErrorLog("      o is not nothing");

                        // Writes to the dialog's file name, which on this path is the same as
                        // sFlPath.
                        grdCtrlRMSReport.ExportToXlsx(saveAsFile.FileName, o);
                        mdlCommon.ErrorLog("step8");
                        MessageBox.Show(" File Saved. Location:" + saveAsFile.FileName);
                    }
                }

            }
            catch (Exception ex)
            {
                mdlCommon.ErrorLog(ex);
            }
        }

        /// <summary>
        /// Writes the grid's DataTable as comma-separated text, one objWLog.Add call per data row.
        /// It writes nothing unless the data source is a DataTable with at least one row. Values
        /// containing a comma, quote or line break are quoted, with inner quotes doubled.
        /// </summary>
        public void SaveCSVDevXNew(DevExpress.XtraGrid.GridControl grdCtrlRMSReport, string sFlPath = "")
        {
            try
            {
                SaveFileDialog saveAsFile = new SaveFileDialog();
                string sDIR = Application.StartupPath + "\\FileData";
                if (sFlPath == "")
                {
                    saveAsFile.InitialDirectory = sDIR;
                    if (!Directory.Exists(sDIR))
                        Directory.CreateDirectory(sDIR);
                    saveAsFile.DefaultExt = ".csv";
                    saveAsFile.Title = "Save As CSV";
                    saveAsFile.Filter = "CSV files (*.csv)|*.csv";

                    if (saveAsFile.ShowDialog() == DialogResult.OK)
                        sFlPath = saveAsFile.FileName;

                    if (sFlPath != "")
                    {
                        // The check compares the runtime type name, so only a plain DataTable
                        // passes. A DataView, a binding source or a class derived from DataTable
                        // ends the method without writing or showing a message.
                        if ((grdCtrlRMSReport.DataSource != null && grdCtrlRMSReport.DataSource.GetType().Name == "DataTable"))
                        {
                            DataTable dtab = (DataTable)grdCtrlRMSReport.DataSource;
                            clsWriteLog objWLog = new clsWriteLog(saveAsFile.FileName);
                            if (dtab != null && dtab.Rows.Count > 0)
                            {
                                // Removes any earlier file at this path before the first row is
                                // added; File.Delete does not throw when the file is absent.
                                File.Delete(saveAsFile.FileName);
                                int i = 0;
                                // Each pass builds one line in its own buffer and hands it to
                                // objWLog.Add. With 3 rows that makes 3 Add calls, and the first
                                // one also carries the header.
                                for (int iRow = 0; iRow <= dtab.Rows.Count - 1; iRow++)
                                {
                                    // Buffer 
                                    System.Text.StringBuilder datatext = new System.Text.StringBuilder();
                                    int NumCol = dtab.Columns.Count;
                                    string DL = ",";
                                    int iLastCol = NumCol - 1;
                                    // Creating first line is from Column of the dataset.
                                    if (i == 0)
                                    {
                                        for (int iCol = 0; iCol <= iLastCol; iCol++)
                                        {
                                            datatext.Append(dtab.Columns[iCol].ColumnName);
                                            if (iCol != iLastCol)
                                                datatext.Append(DL);
                                        }
                                        datatext.AppendLine();
                                    }
                                    for (int iCol = 0; iCol <= iLastCol; iCol++)
                                    {
                                        // ToString on a DBNull cell gives an empty string, so
                                        // missing values become empty fields between commas.
                                        datatext.Append(CsvField(dtab.Rows[iRow][iCol].ToString()));
                                        if (iCol != iLastCol)
                                            datatext.Append(DL);
                                    }
                                    objWLog.Add(datatext.ToString());

                                    i += 1;
                                }

                                // Shown only when rows were written; an empty table returns
                                // silently.
                                MessageBox.Show(" File Saved. Location:" + saveAsFile.FileName);
                            }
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
        /// Quotes a value only when it holds a comma, double quote, CR or LF. Example: a,"b"
        /// becomes "a,""b""" because the inner quotes are doubled and then the whole value is
        /// wrapped. The value abc comes back unchanged.
        /// </summary>
        private static string CsvField(string s)
        {
            if (s.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0)
                return s;
            return "\"" + s.Replace("\"", "\"\"") + "\"";
        }

    }
}
