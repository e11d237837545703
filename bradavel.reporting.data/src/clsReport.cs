/*
 * Loads the settings rows of one report from a settings table joined to its key table, and renders
 * that report's definition through a local ReportViewer into an XLS, PDF, EMF or CSV file. The
 * constructor stores the data access object and report id and calls LoadData at once, which fills
 * a DataTable and wraps it in a DataView. Each property getter sets that shared view's RowFilter
 * to one Key and reads the matching rows, so the filter left on the view is whatever the last
 * getter set. Export reads the export type, path and data set list through those getters, runs
 * each data set's query through bradavel.data._Variables.current_clsData, and writes the rendered
 * bytes over the target file. The second Export overload first substitutes caller tokens into each
 * query and into matching report parameters.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using bradavel.data;
using System.Data;
using System.IO;
using bradavel.foundation;
using Microsoft.Reporting.WinForms;
using bradavel.languages.foundation;
using System.Windows.Forms;

namespace bradavel.reporting.data
{
    /// <summary>
    /// Holds one report's settings and exports it; the properties need LoadData to have built
    /// return_DataView_Settings, otherwise each getter that touches the view throws a
    /// NullReferenceException.
    /// </summary>
    public class clsReport
    {
        /// <summary>
        /// Settings are loaded once, here, for the id given; changing ReportID later has no effect
        /// until LoadData is called again. When _clsData is null, LoadData does nothing and the
        /// view stays null.
        /// </summary>
        public clsReport(ref clsData _clsData, int _ReportID )
        {
            private_clsData = _clsData;
            ReportID = _ReportID;
            LoadData();
        }

        #region Interops

        /// <summary>
        /// Used only by Dispose to close private_IntPtrHandle.
        /// </summary>
        [DllImport("Kernel32", CharSet = CharSet.Auto)]
        private extern static Boolean CloseHandle(IntPtr handle);
        #endregion

        // Flag: Has Dispose already been called?
        bool private_Disposed = false;

        // Unmanaged handle.
        IntPtr private_IntPtrHandle;

        // Instantiate a Component object.
        Component private_Component = new Component();

        // Public implementation of Dispose pattern callable by consumers.
        public void Dispose()
        {
            // Passing true also disposes the managed Component; SuppressFinalize follows so the
            // object is not queued for finalization afterwards.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        // Protected implementation of Dispose pattern.
        protected virtual void Dispose(bool disposing)
        {
            // Makes a second Dispose call a no-op, so the handle is not closed twice.
            if (private_Disposed) return;

            if (disposing) {
                // Free any other managed objects here.
                private_Component.Dispose();
            }

            // Free any unmanaged objects here.
            CloseHandle(private_IntPtrHandle);
            private_IntPtrHandle = IntPtr.Zero;

            // Set last, after both managed and unmanaged cleanup have run.
            private_Disposed = true;
        }


        /// <summary>
        /// Source of the settings query only; the data set queries in Export go through
        /// bradavel.data._Variables.current_clsData instead.
        /// </summary>
        clsData private_clsData;

        /// <summary>
        /// Raw settings rows with columns FK_Parent, FK_SettingKey, Value, Filter01, FK_DataType
        /// and Key; replaced on each LoadData call.
        /// </summary>
        public DataTable return_DataTable_Settings;

        /// <summary>
        /// Shared by every property getter; each getter overwrites RowFilter before reading, so no
        /// getter relies on a filter set elsewhere.
        /// </summary>
        public DataView return_DataView_Settings;

        int private_ReportID = 0;

        #region Properties

        /// <summary>
        /// Plain accessor; setting it only changes the id that the next LoadData call filters on.
        /// </summary>
        public int ReportID
        {
            get { return private_ReportID; }
            set { private_ReportID = value; }
        }

        /// <summary>
        /// Returns "" unless exactly one 'Path' row exists, so both a missing key and a duplicated
        /// key give an empty path.
        /// </summary>
        public string ReportPath
        {
            get {
                return_DataView_Settings.RowFilter = "Key = 'Path'";
                if (return_DataView_Settings.Count == 1) {
                    // The comparison is case-insensitive, so "Local" or "LOCAL" also select the
                    // executable's folder; any other value is used as a literal folder.
                    if (return_DataView_Settings[0]["Value"].ToString().ToLower() == "local")
                    {
                        return bradavel.foundation._Variables.static_ExecutablePath;
                    }
                    else
                    {
                        return return_DataView_Settings[0]["Value"].ToString();
                    }
                }
                else {
                    return "";
                }
            }
        }

        /// <summary>
        /// Same single-row rule as ReportPath; the {culture} token lets one setting point to a
        /// different file per language, for example "Sales.{culture}.rdlc" with culture de-DE gives
        /// "Sales.de-DE.rdlc".
        /// </summary>
        public string ReportFile
        {
            get
            {
                return_DataView_Settings.RowFilter = "Key = 'File'";
                if (return_DataView_Settings.Count == 1)
                {
                    return return_DataView_Settings[0]["Value"].ToString().Replace("{culture}", bradavel.languages.foundation._Variables.static_currentCulture);
                }
                else
                {
                    return "";
                }
            }
        }

        /// <summary>
        /// Returns the raw value, and Export matches it case-sensitively against XLS, PDF, EMF and
        /// CSV; any other value, or "" from a missing or duplicated key, makes Export write no
        /// file.
        /// </summary>
        public string ReportExportType
        {
            get
            {
                return_DataView_Settings.RowFilter = "Key = 'ExportType'";
                if (return_DataView_Settings.Count == 1)
                {
                    return return_DataView_Settings[0]["Value"].ToString();
                }
                else
                {
                    return "";
                }
            }
        }

        /// <summary>
        /// Reading this resets the view's filter twice, first to 'Path' and then to 'File'.
        /// </summary>
        public string ReportPathFile
        {
            get
            {
                // With ReportPath "local" resolving to the executable folder and ReportFile
                // "Sales.rdlc", the result is that folder plus "Sales.rdlc"; if ReportPath is ""
                // the result is just the file name.
                return Path.Combine(ReportPath, ReportFile);
            }
        }

        /// <summary>
        /// Unlike the single-value properties, several 'DataSet' rows are allowed, one per data
        /// source the report definition uses.
        /// </summary>
        public List<string[]> ReportDataSets
        {
            get
            {
                return_DataView_Settings.RowFilter = "Key = 'DataSet'";
                if (return_DataView_Settings.Count >= 1)
                {
                    // Name & SQL Query                    
                    List<string[]> _values = new List<string[]>();
                    foreach (DataRowView _DataRowView in return_DataView_Settings)
                    {
                        // Each entry is a pair: index 0 is the data source name from Filter01,
                        // index 1 is the query text from Value; Export relies on this order.
                        _values.Add(new string[] { _DataRowView["Filter01"].ToString(), _DataRowView["Value"].ToString() });
                    }

                    return _values;
                }
                else
                {
                    // Null, not an empty list, signals that no data set rows exist; callers check
                    // for null before iterating.
                    return null;
                }
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Replaces both return_DataTable_Settings and return_DataView_Settings, so any RowFilter
        /// on the previous view is dropped and the new view starts unfiltered.
        /// </summary>
        public void LoadData()
        {
            // Leaves the existing table and view untouched when no data access object was
            // supplied.
            if(private_clsData != null)
            {
                string _SQL = "";

                _SQL = " SELECT s.[FK_Parent], ";
                _SQL = _SQL + "       s.[FK_SettingKey], ";
                _SQL = _SQL + "\t      s.[Value], ";
                _SQL = _SQL + "\t      s.[Filter01], ";
                _SQL = _SQL + "\t      sk.[FK_DataType], ";
                _SQL = _SQL + "\t      sk.[Key] ";
                // The database name is resolved through GetDatabase and combined with schema and
                // table into a three-part name; the join below repeats the same prefix for the key
                // table.
                _SQL = _SQL + "FROM " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_Settings + " s ";
                _SQL = _SQL + "INNER JOIN " + private_clsData.GetDatabase(_Variables.static_Database) + "." + _Variables.static_Schema + "." + _Variables.static_table_SettingKeys + " sk ";
                _SQL = _SQL + "ON s.[FK_SettingKey] = sk.[ID] ";
                // Restricts rows to settings whose parent is this report; with ReportID 7 the
                // clause reads "WHERE s.[FK_Parent] = 7".
                _SQL = _SQL + "WHERE s.[FK_Parent] = " + ReportID.ToString() + " ";
                // Settings with a null Value are excluded, so for the getters such a key counts
                // the same as a missing one.
                _SQL = _SQL + "AND   s.[Value] is not null  ";


                return_DataTable_Settings = private_clsData.GetDataTable(_SQL, _Variables.static_table_Settings, _Variables.static_Schema);

                return_DataView_Settings = new DataView(return_DataTable_Settings);
            }
        }

        /// <summary>
        /// Builds a fresh ReportViewer per call; the four branches differ only in the render format
        /// passed to LocalReport.Render.
        /// </summary>
        public void Export(string _ExportPathFile, out string _Return)
        {
            // ReportExportType is read anew for each test, which resets the view's filter each
            // time; at most one branch can match since the value does not change between tests.
            if (ReportExportType == "XLS")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                // ReportPathFile is read before data sources are added, so the definition file is
                // located from the current 'Path' and 'File' settings.
                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Sets Datasets
                if(ReportDataSets != null)
                {
                    // ReportDataSets is read a second time here, rebuilding the list from the view
                    // after the null check.
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        // The query text goes unchanged to current_clsData, and each result is
                        // bound under the name the report definition expects.
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_DataSet[1])));
                    }
                }

                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                // "Excel" is the render format used for the XLS export type.
                byte[] bytes = _ReportViewer.LocalReport.Render("Excel");
                // Any existing file at the target is removed first; FileMode.Create below would
                // also truncate it.
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // Same steps as the XLS branch, rendered with the "PDF" format.
            if (ReportExportType == "PDF")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Sets Datasets
                if (ReportDataSets != null)
                {
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_DataSet[1])));
                    }
                }
                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                byte[] bytes = _ReportViewer.LocalReport.Render("PDF");
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // Same steps as the XLS branch, but rendered as an image.
            if (ReportExportType == "EMF")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Sets Datasets
                if (ReportDataSets != null)
                {
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_DataSet[1])));
                    }
                }
                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                // The device info selects EMF as the image output format of the "Image" renderer.
                byte[] bytes = _ReportViewer.LocalReport.Render("Image", "<DeviceInfo><OutputFormat>EMF</OutputFormat></DeviceInfo>");
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // Same steps as the XLS branch, rendered with the "CSV" format.
            if (ReportExportType == "CSV")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Sets Datasets
                if (ReportDataSets != null)
                {
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_DataSet[1])));
                    }
                }
                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                byte[] bytes = _ReportViewer.LocalReport.Render("CSV");
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // Only assigned here, after whichever branch ran, so callers always receive an empty
            // string when the method returns normally.
            _Return = "";
        }

        /// <summary>
        /// Each _Replaces entry is a token/value pair; the token is substituted into every data set
        /// query, and the token with braces stripped names a report parameter to set, for example
        /// {"{Year}", "2020"} changes "... WHERE Y = {Year}" to "... WHERE Y = 2020" and sets
        /// parameter Year to "2020".
        /// </summary>
        public void Export(List<string[]> _Replaces, string _ExportPathFile, out string _Return)
        {
            // The four branches repeat the same steps and differ only in the render format, as in
            // the first overload.
            if (ReportExportType == "XLS")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                // Set local external images to true, so it will enable local reporting extension checking for which images are 
                // local version 
                _ReportViewer.LocalReport.EnableExternalImages = true;

                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Getting report parameters
                List<string> _ReportParameters = new List<string>();
                // Parameter names come from the report definition, so ReportPath must already be
                // set; only these names can receive values below.
                foreach (ReportParameterInfo _ReportParameterInfo in _ReportViewer.LocalReport.GetParameters())
                {
                    _ReportParameters.Add(_ReportParameterInfo.Name);
                }

                // Sets Datasets
                if(ReportDataSets != null)
                {
                    // Replacements are applied in list order to each query, so an earlier value
                    // that itself contains a later token would be replaced again.
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        string _dataSet = _DataSet[1];
                        foreach (string[] _Replace in _Replaces)
                        {
                            // string.Replace is case-sensitive and replaces every occurrence of
                            // the token in the query.
                            _dataSet = _dataSet.Replace(_Replace[0], _Replace[1]);
                        } 
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_dataSet)));
                    }
                }

                // Setting report parammeters with same names
                foreach (string[] _Replace in _Replaces)
                {
                    // Both "{" and "}" are removed anywhere in the token, so "{Year}" matches a
                    // parameter named Year; tokens with no matching parameter are used only for
                    // query substitution.
                    if (_ReportParameters.Contains(_Replace[0].Replace("{", "").Replace("}", "")))
                    {
                        ReportParameter _ReportParameter = new ReportParameter();
                        _ReportParameter.Name = _Replace[0].Replace("{", "").Replace("}", "");
                        _ReportParameter.Values.Add(_Replace[1]);
                        // SetParameters is called once per matching entry; if two entries map to
                        // the same name, the later call runs last.
                        _ReportViewer.LocalReport.SetParameters(new[] { _ReportParameter });
                    }
                }


                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                // Data sources and parameters are all in place before rendering, since Render
                // processes the report with whatever has been set on LocalReport.
                byte[] bytes = _ReportViewer.LocalReport.Render("Excel");
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // Same steps as the XLS branch of this overload, rendered with the "PDF" format.
            if (ReportExportType == "PDF")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                // Set local external images to true, so it will enable local reporting extension checking for which images are 
                // local version 
                _ReportViewer.LocalReport.EnableExternalImages = true;

                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Getting report parameters
                List<string> _ReportParameters = new List<string>();
                foreach (ReportParameterInfo _ReportParameterInfo in _ReportViewer.LocalReport.GetParameters())
                {
                    _ReportParameters.Add(_ReportParameterInfo.Name);
                }
                
                // Sets Datasets
                if (ReportDataSets != null)
                {
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        string _dataSet = _DataSet[1];
                        foreach (string[] _Replace in _Replaces)
                        {
                            _dataSet = _dataSet.Replace(_Replace[0], _Replace[1]);
                        }
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_dataSet)));
                    }
                }

                // Setting report parammeters with same names
                foreach (string[] _Replace in _Replaces)
                {
                    if (_ReportParameters.Contains(_Replace[0].Replace("{", "").Replace("}", "")))
                    {
                        ReportParameter _ReportParameter = new ReportParameter();
                        _ReportParameter.Name = _Replace[0].Replace("{", "").Replace("}", "");
                        _ReportParameter.Values.Add(_Replace[1]);
                        _ReportViewer.LocalReport.SetParameters(new[] {_ReportParameter });
                    }
                }

                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                byte[] bytes = _ReportViewer.LocalReport.Render("PDF");
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // Same steps as the XLS branch of this overload, rendered as an EMF image through the
            // device info string below.
            if (ReportExportType == "EMF")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                // Set local external images to true, so it will enable local reporting extension checking for which images are 
                // local version 
                _ReportViewer.LocalReport.EnableExternalImages = true;

                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Getting report parameters
                List<string> _ReportParameters = new List<string>();
                foreach (ReportParameterInfo _ReportParameterInfo in _ReportViewer.LocalReport.GetParameters())
                {
                    _ReportParameters.Add(_ReportParameterInfo.Name);
                }

                // Sets Datasets
                if (ReportDataSets != null)
                {
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        string _dataSet = _DataSet[1];
                        foreach (string[] _Replace in _Replaces)
                        {
                            _dataSet = _dataSet.Replace(_Replace[0], _Replace[1]);
                        }
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_dataSet)));
                    }
                }

                // Setting report parammeters with same names
                foreach (string[] _Replace in _Replaces)
                {
                    if (_ReportParameters.Contains(_Replace[0].Replace("{", "").Replace("}", "")))
                    {
                        ReportParameter _ReportParameter = new ReportParameter();
                        _ReportParameter.Name = _Replace[0].Replace("{", "").Replace("}", "");
                        _ReportParameter.Values.Add(_Replace[1]);
                        _ReportViewer.LocalReport.SetParameters(new[] { _ReportParameter });
                    }
                }

                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                byte[] bytes = _ReportViewer.LocalReport.Render("Image", "<DeviceInfo><OutputFormat>EMF</OutputFormat></DeviceInfo>");
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // Same steps as the XLS branch of this overload, rendered with the "CSV" format.
            if (ReportExportType == "CSV")
            {
                ReportViewer _ReportViewer = new ReportViewer();
                // Set local external images to true, so it will enable local reporting extension checking for which images are 
                // local version 
                _ReportViewer.LocalReport.EnableExternalImages = true;

                _ReportViewer.LocalReport.ReportPath = ReportPathFile;

                // Getting report parameters
                List<string> _ReportParameters = new List<string>();
                foreach (ReportParameterInfo _ReportParameterInfo in _ReportViewer.LocalReport.GetParameters())
                {
                    _ReportParameters.Add(_ReportParameterInfo.Name);
                }

                // Sets Datasets
                if (ReportDataSets != null)
                {
                    foreach (string[] _DataSet in ReportDataSets)
                    {
                        string _dataSet = _DataSet[1];
                        foreach (string[] _Replace in _Replaces)
                        {
                            _dataSet = _dataSet.Replace(_Replace[0], _Replace[1]);
                        }
                        _ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(_DataSet[0], (DataTable)bradavel.data._Variables.current_clsData.GetDataTable(_dataSet)));
                    }
                }

                // Setting report parammeters with same names
                foreach (string[] _Replace in _Replaces)
                {
                    if (_ReportParameters.Contains(_Replace[0].Replace("{", "").Replace("}", "")))
                    {
                        ReportParameter _ReportParameter = new ReportParameter();
                        _ReportParameter.Name = _Replace[0].Replace("{", "").Replace("}", "");
                        _ReportParameter.Values.Add(_Replace[1]);
                        _ReportViewer.LocalReport.SetParameters(new[] { _ReportParameter });
                    }
                }

                _ReportViewer.LocalReport.Refresh();

                _ReportViewer.ProcessingMode = ProcessingMode.Local;
                _ReportViewer.RefreshReport();

                byte[] bytes = _ReportViewer.LocalReport.Render("CSV");
                File.Delete(_ExportPathFile);
                using (FileStream fs = new FileStream(_ExportPathFile, FileMode.Create))
                {
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }

            // As in the first overload, this is the only assignment, made after any branch has
            // written its file.
            _Return = "";
        }        

        #endregion
    }
}
