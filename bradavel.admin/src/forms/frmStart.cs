/*
 * Provides an admin window with two tabs: one encrypts or decrypts typed text with a shared global
 * password, and the other reads a debug-info text file on a background thread and lists its
 * entries in a read-only grid. Load applies texts and layout behind a wait indicator, which Shown
 * clears after subscribing to the static language and login-context events. FormClosing asks the
 * worker to stop and removes those subscriptions. The chosen file path is kept in
 * private_DebugInfoPathFile, which RunDebugInfo rereads on each worker pass. Each pass adds only
 * entries whose ID the table lacks, and all control updates from the worker go through Invoke or
 * BeginInvoke.
 */
namespace bradavel.admin.forms
{
    #region "Imports"

    using Infragistics.Win.UltraWinTabControl;
    using bradavel.foundation.security;
    using bradavel.foundation.settings;
    using bradavel.foundation.threading;
    using bradavel.languages.foundation;
    using bradavel.layout.windows;
    using bradavel.users.data;
    using bradavel.users.windows.login;
    using bradavel.windows.controls;
    using bradavel.windows.controls.buttons;
    using bradavel.windows.controls.editors;
    using bradavel.windows.controls.grids;
    using bradavel.windows.controls.labels;
    using bradavel.windows.convert;
    using bradavel.windows.forms.foundation;
    using bradavel.windows.messaging;
    using System;
    using System.Data;
    using System.IO;
    using System.Windows.Forms;
    using _Variables = bradavel.admin._Variables;

    #endregion

    #region "frmStart"

    public class frmStart : frmStandard
    {
        #region "Fields"

        /// <summary>
        /// Parsed entries, with ID as primary key. Created on the first RunDebugInfo pass and kept
        /// across passes, so later passes can tell which IDs are already present.
        /// </summary>
        private DataTable private_DataTableDebugInfo = null;
        /// <summary>
        /// View over the same table, used only for its RowFilter to test whether an ID already
        /// exists before a row is added.
        /// </summary>
        private DataView private_DataViewDebugInfo = null;
        /// <summary>
        /// Static, so the flag is shared by every instance of this form; while it is set, another
        /// RunDebugInfo call returns at once.
        /// </summary>
        private static bool static_DebugInfoRunning = false;
        private clsLanguages private_clsLanguages = new clsLanguages();
        private clsLayout private_clsLayout = new clsLayout();
        private clsSettings private_clsSettings = new clsSettings();
        /// <summary>
        /// Null until Start is clicked, which is why FormClosing checks it before signalling a
        /// stop.
        /// </summary>
        private clsThreading private_clsThreadingDebugInfo = null;

        private ctlTabControl ctlTabControl_Admin;
        private UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private UltraTabPageControl ultraTabPageControl1;
        private ctlButton ctlButton_Decrypt;
        private ctlButton ctlButton_Encrypt;
        private ctlLabel ctlLabel_ctlTextBox_Result;
        private ctlLabel ctlLabel_ctlTextBox_Text;
        private ctlTextBox ctlTextBox_Result;
        private ctlTextBox ctlTextBox_Text;
        private UltraTabPageControl ultraTabPageControl2;
        private ctlButton ctlButton_ctlTextBox_DebugInfo_PathFile_Select;
        private ctlButton ctlButton_DebugInfo_Stop;
        private ctlButton ctlButton_DebugInfo_Start;
        private ctlTextBox ctlTextBox_DebugInfo_PathFile;
        private ctlGridDataTable ctlGridDataTable_DebugInfo;

        /// <summary>
        /// Path that the worker reads, so RunDebugInfo never touches the text box itself. The
        /// TextChanged handler and the file picker both keep it equal to the box.
        /// </summary>
        private string private_DebugInfoPathFile = "";
        private System.ComponentModel.IContainer components = null;

        #endregion

        #region "frmStart"

        public frmStart()
        {
            InitializeComponent();

            // These two buttons are not declared in this class; they come from frmStandard.
            ctlButton_Left.Click             += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click            += new EventHandler(ctlButton_Right_Click);
            // Wired so a typed path reaches private_DebugInfoPathFile, not only a picked one.
            ctlTextBox_DebugInfo_PathFile.TextChanged += new EventHandler(ctlTextBox_DebugInfo_PathFile_TextChanged);
        }

        #endregion

        #region "Form Events"

        private void frmStart_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts)
                    SetTexts();

                Cursor.Current = Cursors.WaitCursor;
                // The wait indicator started here stays up until frmStart_Shown calls WaitStop, so
                // layout and first paint happen behind it.
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void frmStart_Shown(object sender, EventArgs e)
        {
            try
            {
                // Subscribes only at runtime. Both events are static and would keep a reference to
                // this form, so FormClosing removes them again.
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    clsLogin.ContextSwitched     += new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                this.Icon = new clsConvert().GetIconFromBitmap(_Variables.static_PlugInImage);

                WaitStop();

                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void frmStart_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Only sets the stop request; the form does not wait for the worker to finish.
                if (private_clsThreadingDebugInfo != null)
                    private_clsThreadingDebugInfo.input_StopThread =  true;

                // List of actions while runtime
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // Removing with a new delegate works because delegates compare equal when
                    // target and method match.
                    clsLanguages.LanguageChanged  -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    clsLogin.ContextSwitched      -= new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Event Handlers"

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {


            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                new clsStart().Close();

                this.Close();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Events"

        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (input_WithSetTexts)
                    SetTexts();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void clsLogin_ContextSwitched()
        {
            try
            {
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Actions"

        private void ctlButton_Encrypt_Click(object sender, EventArgs e)
        {
            try
            {
                // Empty input leaves the result box unchanged. Decrypt uses the same
                // static_GlobalPassword, so text encrypted here can be decrypted on the same tab.
                if (ctlTextBox_Text.Text != "")
                    ctlTextBox_Result.Text = new clsSecurity().EncryptString(ctlTextBox_Text.Text, bradavel.foundation._Variables.static_GlobalPassword);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Decrypt_Click(object sender, EventArgs e)
        {
            try
            {
                // A text that does not decrypt raises an exception, which goes to ShowError, and
                // the result box keeps its old value.
                if (ctlTextBox_Text.Text != "")
                    ctlTextBox_Result.Text = new clsSecurity().DecryptString(ctlTextBox_Text.Text, bradavel.foundation._Variables.static_GlobalPassword);
                }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_ctlTextBox_DebugInfo_PathFile_Select_Click(object sender, EventArgs e)
        {
            try
            {
                // OpenFileDialog
                {
                    OpenFileDialog OpenFileDialog = new OpenFileDialog();

                    // Caption
                    OpenFileDialog.Title = private_clsLanguages.GetText("frmStart.ctlButton_ctlTextBox_DebugInfo_PathFile_Select_Click._OpenFileDialog.Title", _Variables.static_LanguageNamespace, "Select DebugInfo file");

                    // Settings
                    OpenFileDialog.Filter = "XML " + private_clsLanguages.GetText("global.File", bradavel.foundation._Variables.static_LanguageNamespace, "File") + " (.debug|*.debug";
                    OpenFileDialog.Multiselect = false;
                    // The settings key is the type's full name, the form's Name and a fixed
                    // suffix, so the last folder is remembered per form. SetSetting below must use
                    // the identical key, and an empty value leaves the dialog's default folder.
                    if (private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".cltButton_ctlTextBox_DebugInfo_PathFile_Click.path").ToString() != "")
                        OpenFileDialog.InitialDirectory = private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".cltButton_ctlTextBox_DebugInfo_PathFile_Click.path").ToString();

                    if (OpenFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        // Stores only the directory, so the next dialog opens in that folder.
                        private_clsSettings.SetSetting("string", this.GetType().FullName + "." + this.Name + ".cltButton_ctlTextBox_DebugInfo_PathFile_Click.path", Path.GetDirectoryName(OpenFileDialog.FileName));

                        ctlTextBox_DebugInfo_PathFile.Text = OpenFileDialog.FileName;
                        // Assigning the box's Text also raises TextChanged, which sets this field
                        // from the same value.
                        private_DebugInfoPathFile          = OpenFileDialog.FileName;
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlTextBox_DebugInfo_PathFile_TextChanged(object sender, EventArgs e)
        {
            try
            {
                private_DebugInfoPathFile = ctlTextBox_DebugInfo_PathFile.Text;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_DebugInfo_Start_Click(object sender, EventArgs e)
        {
            try
            {
                // Start does nothing, with no message, if the path in the box is not an existing
                // file.
                if (!File.Exists(ctlTextBox_DebugInfo_PathFile.Text))
                    return;

                // A new worker object is created on each Start. It is configured for interval mode
                // with 2000, a processor affinity of "ALL" and the name "DebugInfo", and
                // StartThread is given RunDebugInfo as its work.
                private_clsThreadingDebugInfo = new clsThreading();
                private_clsThreadingDebugInfo.input_Interval               = 2000;
                private_clsThreadingDebugInfo.input_WithInterval           = true;
                private_clsThreadingDebugInfo.input_ProcessorAffinityString = "ALL";
                private_clsThreadingDebugInfo.input_WithProcessorAffinity  = true;
                private_clsThreadingDebugInfo.input_ThreadName             = "DebugInfo";
                private_clsThreadingDebugInfo.StartThread(RunDebugInfo);

                // Only one of Start and Stop is enabled at a time, which keeps Stop from being
                // clicked before the worker field is set.
                ctlButton_DebugInfo_Start.Enabled = false;
                ctlButton_DebugInfo_Stop.Enabled  = true;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_DebugInfo_Stop_Click(object sender, EventArgs e)
        {
            try
            {
                // Relies on Start having created the worker. Through the UI that holds, because
                // Stop stays disabled until then.
                private_clsThreadingDebugInfo.input_StopThread = true;

                ctlButton_DebugInfo_Start.Enabled = true;
                ctlButton_DebugInfo_Stop.Enabled  = false;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Layout & Texts"

        protected void SetLayout()
        {
            try
            {
                // The left base button is hidden; the right one serves as Close, per SetTexts and
                // its click handler.
                ctlButton_Left.Visible            = false;
                                                    ctlTabControl_Admin.SetLayout();
                                                    ctlTabControl_Admin.MinTabWidth = 200;

                ctlButton_Decrypt.SetLayout();
                ctlButton_Encrypt.SetLayout();
                ctlLabel_ctlTextBox_Result.SetLayout();
                ctlLabel_ctlTextBox_Text.SetLayout();
                ctlTextBox_Result.SetLayout();
                ctlTextBox_Text.SetLayout();

                ctlTextBox_DebugInfo_PathFile.SetLayout();
                ctlButton_ctlTextBox_DebugInfo_PathFile_Select.SetLayout();
                ctlButton_DebugInfo_Start.SetLayout();
                ctlButton_DebugInfo_Stop.SetLayout();

                // Initial state: the grid stays hidden until the first RunDebugInfo pass shows it,
                // and only Start is enabled.
                ctlGridDataTable_DebugInfo.Hide();
                ctlButton_DebugInfo_Start.Enabled = true;
                ctlButton_DebugInfo_Stop.Enabled  = false;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        public void SetTexts()
        {
            try
            {
                // With an MDI container, the caption gets a running number equal to the child
                // count. For example, three children give GetUpperBound(0) = 2, then 2 + 1, so the
                // caption ends "(#3)"; with none it is −1 + 1, giving "(#0)".
                if (_Variables.static_MDIContainer != null)
                    this.Text = new clsStart().return_PlugInName + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + _Variables.static_PlugInVersion + " (#" + Convert.ToString(Convert.ToInt32(_Variables.static_MDIContainer.MdiChildren.GetUpperBound(0).ToString()) + 1) + ")";
                else
                    this.Text = new clsStart().return_PlugInName + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + _Variables.static_PlugInVersion;

                ctlButton_Right.Text              = private_clsLanguages.GetText("global.Close",          bradavel.foundation._Variables.static_LanguageNamespace, "Close");
                ctlButton_DebugInfo_Start.Text    = private_clsLanguages.GetText("global.Start",          bradavel.foundation._Variables.static_LanguageNamespace, "Start");
                ctlButton_DebugInfo_Stop.Text     = private_clsLanguages.GetText("global.Stop",           bradavel.foundation._Variables.static_LanguageNamespace, "Stop");
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion

        #region "Others"

        public void RunDebugInfo()
        {
            try
            {
                // Skips a pass while another is running. The flag is cleared after the catch, so
                // an exception does not leave it set.
                if (static_DebugInfoRunning)
                    return;
                static_DebugInfoRunning = true;

                // DataTable
                if (private_DataTableDebugInfo == null)
                {
                    private_DataTableDebugInfo = new DataTable();
                    // Every column is a string. Sort holds a key built from each entry's
                    // timestamp.
                    private_DataTableDebugInfo.Columns.Add("ID",     System.Type.GetType("System.String"));
                    private_DataTableDebugInfo.Columns.Add("Sort",   System.Type.GetType("System.String"));
                    private_DataTableDebugInfo.Columns.Add("Date",   System.Type.GetType("System.String"));
                    private_DataTableDebugInfo.Columns.Add("Time",   System.Type.GetType("System.String"));
                    private_DataTableDebugInfo.Columns.Add("Message",  System.Type.GetType("System.String"));
                    private_DataTableDebugInfo.Columns.Add("Details",  System.Type.GetType("System.String"));
                    private_DataTableDebugInfo.PrimaryKey = new DataColumn[] {private_DataTableDebugInfo.Columns["ID"]};

                    private_DataViewDebugInfo = new DataView(private_DataTableDebugInfo);
                }

                // File
                using (StreamReader reader = new StreamReader(private_DebugInfoPathFile))
                {
                    string line = "";
                    int x = 0;
                    string id = "";
                    string sort = "";
                    string         date = "";
                    string         time = "";
                    string message = "";
                    string details = "";

                    // Each block starts after a line containing the dash run, and x counts lines
                    // since then. x=1 is the ID, x=2 the timestamp, x=3 the message, x=4 the first
                    // details line, and later lines are appended. Example: separator, "A7", a
                    // timestamp, "Saved", "a", "b", separator gives ID "A7", message "Saved",
                    // details "ab".
                    while ((line = reader.ReadLine()) != null)
                    {
                        // The id != "" test sends a separator seen before any ID into the else
                        // branch at x == 0, where it does nothing. A leading separator therefore
                        // just starts the first block. A final block is added only when another
                        // separator follows it.
                        if (line.Contains("------------------") && id != "")
                        {
                            // Invoke runs on the UI thread and waits, so the captured locals still
                            // hold this block's values when the row is added. It also means rows
                            // are only added to the bound table on the UI thread.
                            Invoke(new MethodInvoker(delegate()
                            {
                                // Single quotes are doubled to form a RowFilter string literal,
                                // e.g. O'Neil becomes 'O''Neil'.
                                private_DataViewDebugInfo.RowFilter = "ID = '" + id.Replace("'", "''") + "'";
                                // Existing IDs are skipped, so rereading the whole file each pass
                                // adds only new blocks. A block whose content changes under the
                                // same ID is not updated.
                                if (private_DataViewDebugInfo.Count == 0)
                                    private_DataTableDebugInfo.Rows.Add(new object[] { id, sort, date, time, message, details });
                            }));

                            // Reset to 0 and then incremented below, so the next line is read as x
                            // == 1, the ID.
                            x = 0;
                        }
                        else
                        {
                            if (x == 1)
                            {
                                id            = line;
                                message       = "";
                                details       = "";
                            }
                            if (x == 2)
                            {
                                // The line is parsed with Convert.ToDateTime under the current
                                // culture. A line that is not a date throws, ending the pass
                                // through ShowError with only the rows added so far.
                                sort          = bradavel.foundation._Generic.GetUniqueSessionID(Convert.ToDateTime(line));
                                date          = Convert.ToDateTime(line).ToLongDateString();
                                time          = Convert.ToDateTime(line).ToLongTimeString();
                            }
                            if (x == 3)
                                message       = line;
                            if (x == 4)
                                details       = line;
                            // Further detail lines are concatenated with no separator between
                            // them.
                            if (x > 4)
                                details      += line;
                        }
                        x = x + 1;
                    }
                }

                // BeginInvoke queues the grid update without waiting. The grid is rebound, laid
                // out and shown again after every pass.
                BeginInvoke(new MethodInvoker(delegate()
                {
                    // ctlGridDataTable_DebugInfo
                    {
                        ctlGridDataTable_DebugInfo.input_DataTable      = private_DataTableDebugInfo;
                        ctlGridDataTable_DebugInfo.input_AllowAddNew    = false;
                        ctlGridDataTable_DebugInfo.input_AllowUpdate    = false;
                        ctlGridDataTable_DebugInfo.input_AllowDelete    = false;
                        ctlGridDataTable_DebugInfo.input_WithFilterRow  = true;
                        ctlGridDataTable_DebugInfo.input_WithGroupByBox = false;
                        ctlGridDataTable_DebugInfo.input_WithDataMerge  = true;
                        ctlGridDataTable_DebugInfo.input_WithAutoSizeColumns = true;
                        ctlGridDataTable_DebugInfo.Load();
                        ctlGridDataTable_DebugInfo.SetLayout();
                        ctlGridDataTable_DebugInfo.Show();

                        // Layout
                        ctlGridDataTable_DebugInfo.DisplayLayout.Bands[0].Columns["Sort"].Hidden = true;
                        // The Sort column is hidden but marked as sorted descending, ordering rows
                        // by the timestamp-derived key.
                        ctlGridDataTable_DebugInfo.DisplayLayout.Bands[0].Columns["Sort"].SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Descending;
                    }
                }));
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
            // Outside the try so the flag is cleared whether the pass finished or failed.
            static_DebugInfoRunning = false;
        }

        #endregion

        #region "Designer Generated Code"

        /// <summary>
        /// Disposes the designer's component container, then the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the "Security" and "DebugInfo" tabs, wires the four buttons' Click handlers and
        /// the form's Load, Shown and FormClosing, and sets the grid's appearance. Edits here are
        /// normally made through the designer.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ctlButton_Decrypt = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_Encrypt = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlLabel_ctlTextBox_Result = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_ctlTextBox_Text = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlTextBox_Result = new bradavel.windows.controls.editors.ctlTextBox();
            this.ctlTextBox_Text = new bradavel.windows.controls.editors.ctlTextBox();
            this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_DebugInfo_Stop = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_DebugInfo_Start = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlTextBox_DebugInfo_PathFile = new bradavel.windows.controls.editors.ctlTextBox();
            this.ctlGridDataTable_DebugInfo = new bradavel.windows.controls.grids.ctlGridDataTable();
            this.ctlTabControl_Admin = new bradavel.windows.controls.ctlTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.ultraTabPageControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Result)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Text)).BeginInit();
            this.ultraTabPageControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_DebugInfo_PathFile)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_DebugInfo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTabControl_Admin)).BeginInit();
            this.ctlTabControl_Admin.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraTabPageControl1
            // 
            this.ultraTabPageControl1.Controls.Add(this.ctlButton_Decrypt);
            this.ultraTabPageControl1.Controls.Add(this.ctlButton_Encrypt);
            this.ultraTabPageControl1.Controls.Add(this.ctlLabel_ctlTextBox_Result);
            this.ultraTabPageControl1.Controls.Add(this.ctlLabel_ctlTextBox_Text);
            this.ultraTabPageControl1.Controls.Add(this.ctlTextBox_Result);
            this.ultraTabPageControl1.Controls.Add(this.ctlTextBox_Text);
            this.ultraTabPageControl1.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            this.ultraTabPageControl1.Size = new System.Drawing.Size(737, 335);
            // 
            // ctlButton_Decrypt
            // 
            this.ctlButton_Decrypt.Location = new System.Drawing.Point(152, 69);
            this.ctlButton_Decrypt.Name = "ctlButton_Decrypt";
            this.ctlButton_Decrypt.Size = new System.Drawing.Size(75, 23);
            this.ctlButton_Decrypt.TabIndex = 5;
            this.ctlButton_Decrypt.Text = "Decrypt";
            this.ctlButton_Decrypt.UseVisualStyleBackColor = true;
            this.ctlButton_Decrypt.Click += new System.EventHandler(this.ctlButton_Decrypt_Click);
            // 
            // ctlButton_Encrypt
            // 
            this.ctlButton_Encrypt.Location = new System.Drawing.Point(71, 69);
            this.ctlButton_Encrypt.Name = "ctlButton_Encrypt";
            this.ctlButton_Encrypt.Size = new System.Drawing.Size(75, 23);
            this.ctlButton_Encrypt.TabIndex = 4;
            this.ctlButton_Encrypt.Text = "Encrypt";
            this.ctlButton_Encrypt.UseVisualStyleBackColor = true;
            this.ctlButton_Encrypt.Click += new System.EventHandler(this.ctlButton_Encrypt_Click);
            // 
            // ctlLabel_ctlTextBox_Result
            // 
            this.ctlLabel_ctlTextBox_Result.AutoSize = true;
            this.ctlLabel_ctlTextBox_Result.Location = new System.Drawing.Point(17, 101);
            this.ctlLabel_ctlTextBox_Result.Name = "ctlLabel_ctlTextBox_Result";
            this.ctlLabel_ctlTextBox_Result.Size = new System.Drawing.Size(36, 14);
            this.ctlLabel_ctlTextBox_Result.TabIndex = 3;
            this.ctlLabel_ctlTextBox_Result.Text = "Result";
            // 
            // ctlLabel_ctlTextBox_Text
            // 
            this.ctlLabel_ctlTextBox_Text.AutoSize = true;
            this.ctlLabel_ctlTextBox_Text.Location = new System.Drawing.Point(17, 22);
            this.ctlLabel_ctlTextBox_Text.Name = "ctlLabel_ctlTextBox_Text";
            this.ctlLabel_ctlTextBox_Text.Size = new System.Drawing.Size(26, 14);
            this.ctlLabel_ctlTextBox_Text.TabIndex = 2;
            this.ctlLabel_ctlTextBox_Text.Text = "Text";
            // 
            // ctlTextBox_Result
            // 
            this.ctlTextBox_Result.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_Result.Location = new System.Drawing.Point(71, 98);
            this.ctlTextBox_Result.Multiline = true;
            this.ctlTextBox_Result.Name = "ctlTextBox_Result";
            this.ctlTextBox_Result.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.ctlTextBox_Result.Size = new System.Drawing.Size(660, 71);
            this.ctlTextBox_Result.TabIndex = 1;
            // 
            // ctlTextBox_Text
            // 
            this.ctlTextBox_Text.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_Text.Location = new System.Drawing.Point(71, 19);
            this.ctlTextBox_Text.Multiline = true;
            this.ctlTextBox_Text.Name = "ctlTextBox_Text";
            this.ctlTextBox_Text.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
            this.ctlTextBox_Text.Size = new System.Drawing.Size(660, 44);
            this.ctlTextBox_Text.TabIndex = 0;
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select);
            this.ultraTabPageControl2.Controls.Add(this.ctlButton_DebugInfo_Stop);
            this.ultraTabPageControl2.Controls.Add(this.ctlButton_DebugInfo_Start);
            this.ultraTabPageControl2.Controls.Add(this.ctlTextBox_DebugInfo_PathFile);
            this.ultraTabPageControl2.Controls.Add(this.ctlGridDataTable_DebugInfo);
            this.ultraTabPageControl2.Location = new System.Drawing.Point(1, 23);
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            this.ultraTabPageControl2.Size = new System.Drawing.Size(737, 335);
            // 
            // ctlButton_ctlTextBox_DebugInfo_PathFile_Select
            // 
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.Location = new System.Drawing.Point(537, 10);
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.Name = "ctlButton_ctlTextBox_DebugInfo_PathFile_Select";
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.Size = new System.Drawing.Size(35, 23);
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.TabIndex = 4;
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.Text = "...";
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.UseVisualStyleBackColor = true;
            this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select.Click += new System.EventHandler(this.ctlButton_ctlTextBox_DebugInfo_PathFile_Select_Click);
            // 
            // ctlButton_DebugInfo_Stop
            // 
            this.ctlButton_DebugInfo_Stop.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_DebugInfo_Stop.Location = new System.Drawing.Point(659, 10);
            this.ctlButton_DebugInfo_Stop.Name = "ctlButton_DebugInfo_Stop";
            this.ctlButton_DebugInfo_Stop.Size = new System.Drawing.Size(75, 23);
            this.ctlButton_DebugInfo_Stop.TabIndex = 3;
            this.ctlButton_DebugInfo_Stop.Text = "Stop";
            this.ctlButton_DebugInfo_Stop.UseVisualStyleBackColor = true;
            this.ctlButton_DebugInfo_Stop.Click += new System.EventHandler(this.ctlButton_DebugInfo_Stop_Click);
            // 
            // ctlButton_DebugInfo_Start
            // 
            this.ctlButton_DebugInfo_Start.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_DebugInfo_Start.Location = new System.Drawing.Point(578, 10);
            this.ctlButton_DebugInfo_Start.Name = "ctlButton_DebugInfo_Start";
            this.ctlButton_DebugInfo_Start.Size = new System.Drawing.Size(75, 23);
            this.ctlButton_DebugInfo_Start.TabIndex = 2;
            this.ctlButton_DebugInfo_Start.Text = "Start";
            this.ctlButton_DebugInfo_Start.UseVisualStyleBackColor = true;
            this.ctlButton_DebugInfo_Start.Click += new System.EventHandler(this.ctlButton_DebugInfo_Start_Click);
            // 
            // ctlTextBox_DebugInfo_PathFile
            // 
            this.ctlTextBox_DebugInfo_PathFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_DebugInfo_PathFile.Location = new System.Drawing.Point(2, 11);
            this.ctlTextBox_DebugInfo_PathFile.Name = "ctlTextBox_DebugInfo_PathFile";
            this.ctlTextBox_DebugInfo_PathFile.Size = new System.Drawing.Size(529, 21);
            this.ctlTextBox_DebugInfo_PathFile.TabIndex = 1;
            // 
            // ctlGridDataTable_DebugInfo
            // 
            this.ctlGridDataTable_DebugInfo.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Appearance = appearance1;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridDataTable_DebugInfo.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridDataTable_DebugInfo.Location = new System.Drawing.Point(2, 38);
            this.ctlGridDataTable_DebugInfo.Name = "ctlGridDataTable_DebugInfo";
            this.ctlGridDataTable_DebugInfo.Size = new System.Drawing.Size(732, 294);
            this.ctlGridDataTable_DebugInfo.TabIndex = 0;
            this.ctlGridDataTable_DebugInfo.Text = "ctlGridDataTable1";
            // 
            // ctlTabControl_Admin
            // 
            this.ctlTabControl_Admin.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTabControl_Admin.Controls.Add(this.ultraTabSharedControlsPage1);
            this.ctlTabControl_Admin.Controls.Add(this.ultraTabPageControl1);
            this.ctlTabControl_Admin.Controls.Add(this.ultraTabPageControl2);
            this.ctlTabControl_Admin.Location = new System.Drawing.Point(3, 6);
            this.ctlTabControl_Admin.Name = "ctlTabControl_Admin";
            this.ctlTabControl_Admin.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.ctlTabControl_Admin.Size = new System.Drawing.Size(741, 361);
            this.ctlTabControl_Admin.TabIndex = 3;
            ultraTab1.Key = "Security";
            ultraTab1.TabPage = this.ultraTabPageControl1;
            ultraTab1.Text = "Security";
            ultraTab2.Key = "DebugInfo";
            ultraTab2.TabPage = this.ultraTabPageControl2;
            ultraTab2.Text = "DebugInfo";
            this.ctlTabControl_Admin.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
            // 
            // ultraTabSharedControlsPage1
            // 
            this.ultraTabSharedControlsPage1.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            this.ultraTabSharedControlsPage1.Size = new System.Drawing.Size(737, 335);
            // 
            // frmStart
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(747, 400);
            this.Controls.Add(this.ctlTabControl_Admin);
            this.Name = "frmStart";
            this.Text = "frmStart";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmStart_FormClosing);
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            this.Controls.SetChildIndex(this.ctlTabControl_Admin, 0);
            this.ultraTabPageControl1.ResumeLayout(false);
            this.ultraTabPageControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Result)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Text)).EndInit();
            this.ultraTabPageControl2.ResumeLayout(false);
            this.ultraTabPageControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_DebugInfo_PathFile)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_DebugInfo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTabControl_Admin)).EndInit();
            this.ctlTabControl_Admin.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }

    #endregion
}
