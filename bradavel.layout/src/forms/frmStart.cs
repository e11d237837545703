/*
 * Edits a layout file kept as XML. The chosen path is loaded into a DataSet whose first table
 * holds rows with property, type and value columns. A list shows each distinct property name, and
 * the grid below it shows the rows of the selected name for editing. Control runs from the path
 * text box through Load_DataSet into Load_ctlDataGridView_Properties, whose selection of the first
 * row raises SelectionChanged, and that handler fills the value grid. Cell edits and the new,
 * rename and delete actions all write back into the shared DataSet and set private_HasChanges and
 * private_ReloadValueLists, and Save_DataSet writes the DataSet out and clears the change state.
 * Settings keep the last path, the last browse folder and the splitter position between runs.
 */
using bradavel.windows.forms;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace bradavel.layout.forms
{
    /// <summary>
    /// The wait indicator, the two bottom buttons ctlButton_Left and ctlButton_Right, and the
    /// input_WithSetTexts flag come from the base class chain. Each event handler catches its own
    /// exceptions and reports them through clsMessaging.ShowError, so a failure leaves the form
    /// open in whatever state the handler had reached.
    /// </summary>
    public class frmStart : bradavel.windows.forms.foundation.frmStandard
    {
        /// <summary>
        /// Cached list of distinct type names, sorted, built by GetTypes. It is kept between calls
        /// so each row of the value grid can reuse it until private_ReloadValueLists asks for a
        /// rebuild.
        /// </summary>
        private System.Data.DataView private_DataViewTypes;
        /// <summary>
        /// Cached distinct type/value pairs sorted by value, built by GetValues and filtered by
        /// type on each call.
        /// </summary>
        private System.Data.DataView private_DataViewValues;
        /// <summary>
        /// Shows the rows of the selected property. It is fed a ToTable copy of those rows, so
        /// edits reach private_DataSet only through AfterCellUpdate and Update_DataSet.
        /// </summary>
        private bradavel.windows.controls.grids.ctlGridDataTable ctlGridDataTable_Values;
        /// <summary>
        /// Enabled and shown green after a change. Save_DataSet and SetLayout return it to the
        /// browse button's colors and disable it.
        /// </summary>
        private bradavel.windows.controls.buttons.ctlButton ctlButton_Save;
        private System.Windows.Forms.SplitContainer splitContainer_Languages;
        /// <summary>
        /// Lists one row per distinct property name. Because it has a single column, a selected row
        /// yields exactly one selected cell, and the handlers below read that cell as
        /// SelectedCells[0].
        /// </summary>
        private bradavel.windows.controls.grids.foundation.ctlDataGridView ctlDataGridView_Properties;
        /// <summary>
        /// Filters the property list by substring as the user types.
        /// </summary>
        private bradavel.windows.controls.editors.ctlTextBox ctlTextBox_SearchKeys;
        private bradavel.windows.controls.buttons.ctlButton cltButton_ctlTextBox_PathFile;
        private bradavel.windows.controls.editors.ctlTextBox ctlTextBox_PathFile;
        /// <summary>
        /// Context menu of the property list, offering new, rename and delete.
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip_Layout;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_NewProperty;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_RenameProperty;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_DeleteProperty;

        #region "Attributes"
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        /// <summary>
        /// Settings are read and written as strings under keys joined from the form's full type
        /// name, its Name and a control path, e.g. "bradavel.layout.forms.frmStart" + "." +
        /// "frmStart" + ".ctlTextBox_PathFile.Text".
        /// </summary>
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();

        /// <summary>
        /// Set only at the end of frmStart_Shown, so the splitter position restored there is not
        /// written straight back by SplitterMoved.
        /// </summary>
        private bool private_IsLoaded = false;
        /// <summary>
        /// Holds the loaded file. All code works on Tables[0], whose rows carry the property, type
        /// and value columns.
        /// </summary>
        private DataSet private_DataSet = new DataSet();
        /// <summary>
        /// Path of the file currently held in private_DataSet. It is updated only after the load in
        /// ctlTextBox_PathFile_TextChanged, so during that handler's save prompt it still names the
        /// previous file.
        /// </summary>
        private string private_PathFile = "";
        /// <summary>
        /// Set by any edit, insert, rename or delete and cleared only when a write succeeds. The
        /// close buttons read it after calling Save_DataSet to learn whether the write failed.
        /// </summary>
        private bool private_HasChanges = false;
        /// <summary>
        /// Asks GetTypes to rebuild its cached type list at the next property selection.
        /// </summary>
        private bool private_ReloadValueLists = false;
        #endregion

        private System.ComponentModel.IContainer components = null;
        
         #region "Constructors"

        /// <summary>
        /// Attaches the remaining handlers after InitializeComponent, because the controls must
        /// exist first. The Resize handler keeps the value grid's rows spread over its height.
        /// </summary>
        public frmStart()
        {
            InitializeComponent();

            this.ctlButton_Left.Click += new System.EventHandler(this.ctlButton_Left_Click);
            this.ctlButton_Right.Click += new System.EventHandler(this.ctlButton_Right_Click);

            this.ctlGridDataTable_Values.AfterCellUpdate += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ctlGridDataTable_Values_AfterCellUpdate);

            this.ctlDataGridView_Properties.SelectionChanged += new System.EventHandler(this.ctlDataGridView_Properties_SelectionChanged);

            this.Resize += new System.EventHandler(this.frmStart_Resize);
        }
       
        #endregion

        #region "Events"

        /// <summary>
        /// Starts the wait indicator, which frmStart_Shown stops once the stored path and splitter
        /// position have been applied. SetLayout styles the controls and leaves the save button
        /// disabled.
        /// </summary>
        private void frmStart_Load(object sender, EventArgs e)
        {
            try
            {
                if (this.input_WithSetTexts) { this.SetTexts(); }

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                this.WaitStart(private_clsLanguages.GetText(
                    "global.Wait",
                    bradavel.foundation._Variables.static_LanguageNamespace,
                    "waiting"));

                this.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmStart_Shown(object sender, EventArgs e)
        {
            try
            {
                // Subscribes to the static language and login events only at run time;
                // frmStart_FormClosing removes the same handlers again.
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                // A stored path is put into the text box, which raises TextChanged and so loads
                // the file. Without a stored path the browse dialog opens, and a chosen file loads
                // the same way.
                if (private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".ctlTextBox_PathFile.Text").ToString() != "")
                {
                    this.ctlTextBox_PathFile.Text =
                         private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".ctlTextBox_PathFile.Text").ToString();
                }
                else
                {
                     this.cltButton_ctlTextBox_PathFile_Click(null, null);
                }
                // A stored splitter distance is applied before private_IsLoaded is set, so the
                // SplitterMoved it raises is not saved again.
                if (private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".splitContainer_Languages.SplitterDistance").ToString() != "")
                {
                    // A stored value that is not a whole number or does not fit the container is
                    // ignored.
                    try
                    {
                        this.splitContainer_Languages.SplitterDistance = Convert.ToInt32(private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".splitContainer_Languages.SplitterDistance").ToString());
                    }
                    catch (Exception)
                    {
                    }
                }

                base.WaitStop();
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                private_IsLoaded = true;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmStart_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            try
            {
                // Static events keep a reference to every subscriber, so the handlers are removed
                // when the form closes. A new delegate with the same target and method removes the
                // earlier subscription.
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmStart_Resize(object sender, EventArgs e)
        {
            try
            {
                if (this.ctlGridDataTable_Values.DataSource != null)
                {
                    foreach (Infragistics.Win.UltraWinGrid.UltraGridRow oUltraGridRow in this.ctlGridDataTable_Values.Rows)
                    {
                        // By operator precedence this is (grid height / row count) - 1. With a
                        // 169-pixel grid and 4 rows, integer division gives 42, so each row is 41
                        // pixels high and together the rows fill about the grid height.
                        oUltraGridRow.Height = this.ctlGridDataTable_Values.Height / this.ctlGridDataTable_Values.Rows.Count - 1;
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// The left button saves to the path in the text box and then closes. Save_DataSet catches
        /// its own errors, so private_HasChanges still being true here means the write failed, and
        /// the form stays open.
        /// </summary>
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                Save_DataSet(this.ctlTextBox_PathFile.Text);
                if (private_HasChanges == true) { return; }

                clsStart oclsStart = new clsStart();
                oclsStart.Close();

                this.Close();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
      
        /// <summary>
        /// The right button closes, after offering to save unsaved changes to the loaded file.
        /// Answering No closes without writing. If a chosen save fails, private_HasChanges stays
        /// true and the form stays open, as with the left button.
        /// </summary>
        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                if (private_HasChanges == true && private_PathFile != "")
                {
                    if (MessageBox.Show(
                       private_clsLanguages.GetText(
                           "frmStart.ctlTextBox_PathFile_TextChanged.private_HasChanges",
                           bradavel.layout._Variables.static_LanguageNamespace,
                           "Would you like to save the changes in current Layout file ?") + Environment.NewLine + private_PathFile,
                       bradavel.foundation._Variables.static_Product,
                       MessageBoxButtons.YesNo,
                       MessageBoxIcon.Question,
                       MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                    {
                        Save_DataSet(private_PathFile);
                        if (private_HasChanges == true) { return; }
                    }
                }

                clsStart oclsStart = new clsStart();
                oclsStart.Close();

                this.Close();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
      
        /// <summary>
        /// Runs when the static LanguageChanged event fires and reapplies all captions in the
        /// current language.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (this.input_WithSetTexts) { this.SetTexts(); }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void clsLogin_ContextSwitched()
        {
            try
            {
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        
        /// <summary>
        /// Opens a single-file dialog in the last folder used and stores the chosen file's folder
        /// for the next time. It then puts the path into the text box, which loads the file through
        /// ctlTextBox_PathFile_TextChanged. Cancelling changes nothing.
        /// </summary>
        private void cltButton_ctlTextBox_PathFile_Click(object sender, EventArgs e)
        {
            try
            {
                OpenFileDialog _OpenFileDialog = new OpenFileDialog();
                _OpenFileDialog.Title =
                    private_clsLanguages.GetText(
                   "frmStart.cltButton_ctlTextBox_PathFile_Click._OpenFileDialog.Title",
                   bradavel.layout._Variables.static_LanguageNamespace,
                   "Select XML language file");
                _OpenFileDialog.Filter = "XML " + private_clsLanguages.GetText(
                    "global.File",
                    bradavel.foundation._Variables.static_LanguageNamespace,
                    "File") + " (.xml|*.xml";
                _OpenFileDialog.Multiselect = false;
                if (private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".cltButton_ctlTextBox_PathFile_Click.path").ToString() != "")
                {
                    _OpenFileDialog.InitialDirectory = private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".cltButton_ctlTextBox_PathFile_Click.path").ToString();
                }
                if (_OpenFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    private_clsSettings.SetSetting("string", this.GetType().FullName + "." + this.Name + ".cltButton_ctlTextBox_PathFile_Click.path", System.IO.Path.GetDirectoryName(_OpenFileDialog.FileName));
                    this.ctlTextBox_PathFile.Text = _OpenFileDialog.FileName;
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        
        /// <summary>
        /// Runs on every change to the path text, whether typed or set in code. If a loaded file
        /// has unsaved changes it asks first: Yes writes them to the old path held in
        /// private_PathFile, and No resets the save button through SetLayout. The new text is then
        /// stored as a setting and loaded. A path that names no existing file empties the DataSet
        /// and unbinds both grids.
        /// </summary>
        private void ctlTextBox_PathFile_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (private_HasChanges == true && private_PathFile != "")
                {
                    if (MessageBox.Show(
                        private_clsLanguages.GetText(
                            "frmStart.ctlTextBox_PathFile_TextChanged.private_HasChanges",
                            bradavel.layout._Variables.static_LanguageNamespace,
                            "Would you like to save the changes in current Layout file ?") + Environment.NewLine + private_PathFile,
                        bradavel.foundation._Variables.static_Product,
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question,
                        MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                    {
                        Save_DataSet(private_PathFile);
                    }
                    else { this.SetLayout(); }
                }

                private_clsSettings.SetSetting("string", this.GetType().FullName + "." + this.Name + ".ctlTextBox_PathFile.Text", this.ctlTextBox_PathFile.Text);

                this.Load_DataSet(this.ctlTextBox_PathFile.Text);

                private_PathFile = this.ctlTextBox_PathFile.Text;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Filters the bound property view to names that contain the typed text, with single quotes
        /// doubled so the filter expression stays valid. For example, O'Neil becomes LIKE
        /// '*O''Neil*'. An empty box removes the filter.
        /// </summary>
        private void ctlTextBox_SearchKeys_TextChanged(object sender, EventArgs e)
        {
            try
            {
                if (ctlDataGridView_Properties.DataSource != null)
                {
                    if (ctlTextBox_SearchKeys.Text == "")
                    {
                        ((DataView)ctlDataGridView_Properties.DataSource).RowFilter = "";
                    }
                    else
                    {
                        ((DataView)ctlDataGridView_Properties.DataSource).RowFilter =
                                bradavel.layout.data._Variables.static_attribute_File_Property + " LIKE '*" + ctlTextBox_SearchKeys.Text.Replace("'", "''") + "*'";

                        // When something matches, the first match is selected, which raises
                        // SelectionChanged and loads its values.
                        if (((DataView)ctlDataGridView_Properties.DataSource).Count > 0)
                        {
                            ctlDataGridView_Properties.Rows[0].Selected = true;
                            ctlDataGridView_Properties_CellClick(null, null);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlDataGridView_Properties_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Loads the value grid for the selected property name. Any count other than one, as while
        /// the list is being rebound, is ignored.
        /// </summary>
        private void ctlDataGridView_Properties_SelectionChanged(object sender, EventArgs e)
        {
            try
            {
                if (ctlDataGridView_Properties.SelectedCells != null)
                {
                    if (ctlDataGridView_Properties.SelectedCells.Count == 1)
                    {
                        // A flagged rebuild of the type list is done once here, and clearing the
                        // flag before loading lets InitializeRow, which fires once per row, reuse
                        // the cached type list instead of rebuilding it for every row. Loading a
                        // file, edits, inserts, renames and deletes set the flag again so the next
                        // load picks up the new types.
                        this.GetTypes(private_ReloadValueLists);
                        private_ReloadValueLists = false;
                        this.Load_ctlGridDataTable_Values(ctlDataGridView_Properties.SelectedCells[0].Value.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Runs after a value-grid cell is committed. The grid holds a copy of the rows, so the
        /// row's property, type and value are passed to Update_DataSet, which writes them into
        /// private_DataSet.
        /// </summary>
        private void ctlGridDataTable_Values_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            try
            {
                this.Update_DataSet(
                    e.Cell.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Property].Value.ToString(),
                    e.Cell.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Type].Value.ToString(),
                    e.Cell.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Value].Value.ToString());
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlGridDataTable_Values_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            try
            {
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Runs once per row of the value grid. It tints the type and value cells and gives the
        /// type cell a drop-down of every type in the file, or no drop-down when GetTypes returns
        /// null.
        /// </summary>
        private void ctlGridDataTable_Values_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            try
            {
                e.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Type].Appearance.BackColor = Color.LightGreen;
                e.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Type].Appearance.ForeColor = Color.Black;
                e.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Type].CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
                // Passes the flag as SelectionChanged left it, normally false, so the rows share
                // the cached type list. Each call still builds a new ValueList from that list.
                e.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Type].ValueList = this.GetTypes(private_ReloadValueLists);

                e.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Value].Appearance.BackColor = Color.LightGreen;
                e.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Value].Appearance.ForeColor = Color.Black;
                e.Row.Cells[bradavel.layout.data._Variables.static_attribute_File_Value].CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Stores the splitter position only after loading has finished, so restoring the saved
        /// value in frmStart_Shown does not store it again.
        /// </summary>
        private void splitContainer_Languages_SplitterMoved(object sender, SplitterEventArgs e)
        {
            try
            {
                if (private_IsLoaded == true)
                {
                    private_clsSettings.SetSetting("string", this.GetType().FullName + "." + this.Name + ".splitContainer_Languages.SplitterDistance", splitContainer_Languages.SplitterDistance.ToString());
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Asks for a name, prefilled with the selected one, and adds it only if no existing
        /// property has exactly that name.
        /// </summary>
        private void ToolStripMenuItem_NewProperty_Click(object sender, EventArgs e)
        {
            try
            {
                bradavel.windows.forms.frmInput oInput = new bradavel.windows.forms.frmInput();
                oInput.input_Parent = this;
                oInput.input_DoCenterForm = true;
                oInput.input_Message = "";
                oInput.input_Description = private_clsLanguages.GetText(
                    "frmStart.ToolStripMenuItem_NewProperty_Click.Input.Message",
                    bradavel.layout._Variables.static_LanguageNamespace,
                    "Enter the name of the new property");
                if (ctlDataGridView_Properties.SelectedCells.Count == 1) { oInput.input_Text = ctlDataGridView_Properties.SelectedCells[0].Value.ToString(); }
                if (oInput.ShowDialog() == DialogResult.OK)
                {
                    // Builds the distinct property names and filters them for an exact match, with
                    // quotes doubled. A count of zero means the name is free.
                    DataView _DataView = new DataView(new DataView(private_DataSet.Tables[0]).ToTable(true, bradavel.layout.data._Variables.static_attribute_File_Property));
                    _DataView.RowFilter = bradavel.layout.data._Variables.static_attribute_File_Property + " = '" + oInput.return_Text.Replace("'", "''") + "'";

                    if (_DataView.Count == 0)
                    {
                        // Passes the table and the new name to clsTemplate.InsertEmptyRow, which
                        // adds the row for the new property.
                        new bradavel.layout.data.template.clsTemplate().InsertEmptyRow(
                            private_DataSet.Tables[0],
                            oInput.return_Text);

                        private_HasChanges = true;
                        this.ctlButton_Save.BackColor = Color.LightGreen;
                        this.ctlButton_Save.ForeColor = Color.Black;
                        this.ctlButton_Save.Enabled = true;
                        private_ReloadValueLists = true;

                        // Rebinding the list drops the old search filter. Setting the search text
                        // afterwards filters the list to names that contain the new one and
                        // selects the first match, which loads its values.
                        this.Load_ctlDataGridView_Properties();
                        ctlTextBox_SearchKeys.Text = oInput.return_Text;
                    }
                    else
                    {
                        MessageBox.Show(
                            private_clsLanguages.GetText(
                                "frmStart.ToolStripMenuItem_NewProperty_Click.PropertyExists",
                                bradavel.layout._Variables.static_LanguageNamespace, "The property already exists !"),
                            bradavel.foundation._Variables.static_Product,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation);
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Renames every row of the selected property to the entered name, after checking that no
        /// property already has that name. Entering the unchanged name counts as taken and shows
        /// the message.
        /// </summary>
        private void ToolStripMenuItem_RenameProperty_Click(object sender, EventArgs e)
        {
            try
            {
                if (ctlDataGridView_Properties.SelectedCells.Count == 1)
                {
                    bradavel.windows.forms.frmInput oInput = new bradavel.windows.forms.frmInput();
                    oInput.input_Parent = this;
                    oInput.input_DoCenterForm = true;
                    oInput.input_Message = "";
                    oInput.input_Description = private_clsLanguages.GetText(
                        "frmStart.ToolStripMenuItem_RenameProperty_Click.Input.Message",
                        bradavel.layout._Variables.static_LanguageNamespace,
                        "Enter the new name of the new property");
                    if (ctlDataGridView_Properties.SelectedCells.Count == 1) { oInput.input_Text = ctlDataGridView_Properties.SelectedCells[0].Value.ToString(); }
                    if (oInput.ShowDialog() == DialogResult.OK)
                    {
                        DataView _DataView = new DataView(new DataView(private_DataSet.Tables[0]).ToTable(true, bradavel.layout.data._Variables.static_attribute_File_Property));
                        _DataView.RowFilter = bradavel.layout.data._Variables.static_attribute_File_Property + " = '" + oInput.return_Text.Replace("'", "''") + "'";

                        if (_DataView.Count == 0)
                        {
                            for (int i = private_DataSet.Tables[0].Rows.Count - 1; i >= 0; i--)
                            {
                                if (private_DataSet.Tables[0].Rows[i][bradavel.layout.data._Variables.static_attribute_File_Property].ToString() ==
                                    ctlDataGridView_Properties.SelectedCells[0].Value.ToString())
                                {
                                    private_DataSet.Tables[0].Rows[i][bradavel.layout.data._Variables.static_attribute_File_Property] = oInput.return_Text;
                                }
                            }

                            private_HasChanges = true;
                            this.ctlButton_Save.BackColor = Color.LightGreen;
                            this.ctlButton_Save.ForeColor = Color.Black;
                            this.ctlButton_Save.Enabled = true;
                            private_ReloadValueLists = true;

                            this.Load_ctlDataGridView_Properties();
                            ctlTextBox_SearchKeys.Text = oInput.return_Text;
                        }
                        else
                        {
                            MessageBox.Show(
                                private_clsLanguages.GetText(
                                    "frmStart.ToolStripMenuItem_RenameProperty_Click.PropertyExists",
                                    bradavel.layout._Variables.static_LanguageNamespace, "The property already exists !"),
                                bradavel.foundation._Variables.static_Product,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ToolStripMenuItem_DeleteProperty_Click(object sender, EventArgs e)
        {
            try
            {
                if (ctlDataGridView_Properties.SelectedCells.Count == 1)
                {
                    if (MessageBox.Show(private_clsLanguages.GetText(
                        "frmStart.ToolStripMenuItem_DeleteProperty_Click.Question",
                        bradavel.layout._Variables.static_LanguageNamespace,
                        "Are you sure you like to delete the selected property ?") + Environment.NewLine
                        + ctlDataGridView_Properties.SelectedCells[0].Value.ToString(),
                        bradavel.foundation._Variables.static_Product,
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question,
                        MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                    {
                        // Walks backwards so that removing or marking a row never shifts an index
                        // that has not yet been visited.
                        for (int i = private_DataSet.Tables[0].Rows.Count - 1; i >= 0; i--)
                        {
                            if (private_DataSet.Tables[0].Rows[i][bradavel.layout.data._Variables.static_attribute_File_Property].ToString() ==
                                ctlDataGridView_Properties.SelectedCells[0].Value.ToString())
                            {
                                private_DataSet.Tables[0].Rows[i].Delete();
                            }
                        }
                        // AcceptChanges drops the rows marked as deleted from the table, so later
                        // loops over Rows, such as the one in Update_DataSet, do not meet deleted
                        // rows whose fields cannot be read.
                        private_DataSet.Tables[0].AcceptChanges();

                        private_HasChanges = true;
                        this.ctlButton_Save.BackColor = Color.LightGreen;
                        this.ctlButton_Save.ForeColor = Color.Black;
                        this.ctlButton_Save.Enabled = true;
                        private_ReloadValueLists = true;

                        // The rebuilt list selects its first row, which loads that property's
                        // values.
                        this.Load_ctlDataGridView_Properties();
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

         /// <summary>
         /// Writes to the path shown in the text box, which after a load is the same as
         /// private_PathFile.
         /// </summary>
         private void ctlButton_Save_Click(object sender, EventArgs e)
        {
            try
            {
                this.Save_DataSet(this.ctlTextBox_PathFile.Text);
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        #endregion
        /// <summary>
        /// Applies the control styling. It also returns the save button to the browse button's
        /// colors and disables it, which is why ctlTextBox_PathFile_TextChanged calls it when
        /// changes are discarded.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                this.ctlTextBox_PathFile.SetLayout();
                this.cltButton_ctlTextBox_PathFile.SetLayout();
                this.ctlTextBox_SearchKeys.SetLayout();
                this.ctlButton_Save.SetLayout();
                this.ctlButton_Save.BackColor = this.cltButton_ctlTextBox_PathFile.BackColor;
                this.ctlButton_Save.ForeColor = this.cltButton_ctlTextBox_PathFile.ForeColor;
                this.ctlButton_Save.Enabled = false;
                this.ctlDataGridView_Properties.SetLayout();
                 this.ctlDataGridView_Properties.AllowUserToAddRows = false;
                this.ctlDataGridView_Properties.AllowUserToDeleteRows = false;
                this.ctlDataGridView_Properties.AllowUserToResizeColumns = false;
                this.ctlDataGridView_Properties.AllowUserToResizeRows = false;
                this.ctlDataGridView_Properties.BorderStyle = BorderStyle.None;
                this.ctlDataGridView_Properties.CellBorderStyle = DataGridViewCellBorderStyle.None;
                this.ctlDataGridView_Properties.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
                this.ctlDataGridView_Properties.ColumnHeadersVisible = false;
                // Names can be edited only from code, so they change only through the menu
                // actions, which rename all rows of a property together.
                this.ctlDataGridView_Properties.EditMode = DataGridViewEditMode.EditProgrammatically;
                this.ctlDataGridView_Properties.MultiSelect = false;
                this.ctlDataGridView_Properties.RowHeadersVisible = false;
                this.ctlDataGridView_Properties.ScrollBars = ScrollBars.Vertical;
                // Full-row selection of one row in the one-column list gives SelectionChanged
                // exactly one selected cell for each chosen name.
                this.ctlDataGridView_Properties.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                this.ctlDataGridView_Properties.BackgroundColor = this.BackColor;
                this.ctlDataGridView_Properties.GridColor = this.BackColor;
                this.ctlDataGridView_Properties.DefaultCellStyle.BackColor = this.BackColor;
                this.ctlDataGridView_Properties.DefaultCellStyle.ForeColor = Color.White;
                this.ctlDataGridView_Properties.DefaultCellStyle.SelectionForeColor = Color.White;
                this.ctlGridDataTable_Values.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
        /// <summary>
        /// Sets the window title from the plug-in name and version, adding a count of MDI children
        /// when an MDI container is set. It also sets the captions of the bottom buttons and the
        /// save button, and the captions and icons of the menu items.
        /// </summary>
        public void SetTexts()
        {
            try
            {
                if (bradavel.layout._Variables.static_MDIContainer != null)
                {
                    // GetUpperBound(0) of the MdiChildren array is one less than its length. With
                    // three children the title ends in (#3); with none the bound is -1 and the
                    // title ends in (#0).
                    this.Text = new clsStart().return_PlugInName + " " + this.private_clsLanguages.GetText(
                        "global.Version",
                        bradavel.foundation._Variables.static_LanguageNamespace,
                        "Version") + " " + bradavel.layout._Variables.static_PlugInVersion + " (#" + Convert.ToString(Convert.ToInt32(bradavel.layout._Variables.static_MDIContainer.MdiChildren.GetUpperBound(0).ToString()) + 1) + ")";
                }
                else
                {
                    this.Text = new clsStart().return_PlugInName + " " + this.private_clsLanguages.GetText(
                        "global.Version",
                        bradavel.foundation._Variables.static_LanguageNamespace,
                        "Version") + " " + bradavel.layout._Variables.static_PlugInVersion;
                }
                
                this.ctlButton_Left.Text = this.private_clsLanguages.GetText(
                    "global.Save",
                    bradavel.foundation._Variables.static_LanguageNamespace,
                    "Save");
                this.ctlButton_Right.Text = this.private_clsLanguages.GetText(
                    "global.Cancel",
                    bradavel.foundation._Variables.static_LanguageNamespace,
                    "Cancel");
                
                this.ctlButton_Save.Text = this.private_clsLanguages.GetText(
                    "global.Save",
                    bradavel.foundation._Variables.static_LanguageNamespace,
                    "Save");
                
                this.ToolStripMenuItem_NewProperty.Text = this.private_clsLanguages.GetText(
                    "frmStart.ToolStripMenuItem_NewProperty.Text",
                    bradavel.layout._Variables.static_LanguageNamespace,
                    "New property");
                this.ToolStripMenuItem_NewProperty.Image = bradavel.resources.images.medium.add_win_black_medium;
                this.ToolStripMenuItem_RenameProperty.Text = this.private_clsLanguages.GetText(
                    "frmStart.ToolStripMenuItem_RenameProperty.Text",
                    bradavel.layout._Variables.static_LanguageNamespace,
                    "Rename property");
                this.ToolStripMenuItem_RenameProperty.Image = bradavel.resources.images.medium.refresh_win_black_medium;
                this.ToolStripMenuItem_DeleteProperty.Text = this.private_clsLanguages.GetText(
                    "frmStart.ToolStripMenuItem_DeleteProperty.Text",
                    bradavel.layout._Variables.static_LanguageNamespace,
                    "Delete property");
                this.ToolStripMenuItem_DeleteProperty.Image = bradavel.resources.images.medium.delete_win_black_medium;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Replaces the DataSet contents with the XML file, or empties the DataSet when the file
        /// does not exist. The tables are dropped as well as their rows, so a file with different
        /// columns is read into fresh tables.
        /// </summary>
        private void Load_DataSet(string _PathFile)
        {
            try
            {
                if (File.Exists(_PathFile) == true)
                {
                    private_DataSet.Tables.Clear();
                    private_DataSet.Clear();
                    
                    private_DataSet.ReadXml(_PathFile);
                    // A new file brings new types, so the type list is rebuilt at the next
                    // selection, which Load_ctlDataGridView_Properties triggers right away.
                    private_ReloadValueLists = true;
                    
                    this.Load_ctlDataGridView_Properties();
                }
                else
                {
                    private_DataSet.Tables.Clear();
                    private_DataSet.Clear();
                    
                    // Unbinding both grids keeps them from showing rows of the previous file.
                    this.ctlDataGridView_Properties.DataSource = null;
                    this.ctlGridDataTable_Values.DataSource = null;
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Writes the type and value to every row whose property equals _Property, so all rows of
        /// one property end up with the same pair. For each match it turns the save button green
        /// and enables it, marks the selected name red until Save_DataSet sets it back to white,
        /// and flags the type list for a rebuild. When nothing matches, nothing changes.
        /// </summary>
        private void Update_DataSet(string _Property, string _Type, string _Value)
        {
            try
            {
                foreach (DataRow _DataRow in private_DataSet.Tables[0].Rows)
                {
                    if (_DataRow[bradavel.layout.data._Variables.static_attribute_File_Property].ToString() == _Property)
                    {
                        _DataRow[bradavel.layout.data._Variables.static_attribute_File_Type] = _Type;
                        _DataRow[bradavel.layout.data._Variables.static_attribute_File_Value] = _Value;
                        private_HasChanges = true;

                        this.ctlButton_Save.BackColor = Color.LightGreen;
                        this.ctlButton_Save.ForeColor = Color.Black;
                        this.ctlButton_Save.Enabled = true;
                        this.ctlDataGridView_Properties.SelectedCells[0].Style.ForeColor = Color.Red;
                        this.ctlDataGridView_Properties.SelectedCells[0].Style.SelectionForeColor = Color.Red;
                        private_ReloadValueLists = true;
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Writes every table of the DataSet to the path as XML. If WriteXml throws, the error is
        /// shown, and private_HasChanges, the save button and any red names stay as they were; the
        /// close buttons check for this.
        /// </summary>
        private void Save_DataSet(string _PathFile)
        {
            try
            {
                private_DataSet.WriteXml(_PathFile);
                private_HasChanges = false;

                this.ctlButton_Save.BackColor = this.cltButton_ctlTextBox_PathFile.BackColor;
                this.ctlButton_Save.ForeColor = this.cltButton_ctlTextBox_PathFile.ForeColor;
                this.ctlButton_Save.Enabled = false;

                // Cell 0 is the only column; setting it to white undoes the red that
                // Update_DataSet put on edited names.
                foreach (DataGridViewRow _DataGridViewRow in this.ctlDataGridView_Properties.Rows)
                {
                    _DataGridViewRow.Cells[0].Style.ForeColor = Color.White;
                    _DataGridViewRow.Cells[0].Style.SelectionForeColor = Color.White;
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Binds the list to the distinct property names of Tables[0], sorted by name. For example,
        /// rows for Width, Height and Width give Height and Width. The new view has no RowFilter,
        /// so any search filter is gone until the search text changes again.
        /// </summary>
        private void Load_ctlDataGridView_Properties()
        {
            try
            {
                DataView _DataView = new DataView(new DataView(private_DataSet.Tables[0]).ToTable(true, bradavel.layout.data._Variables.static_attribute_File_Property));
                _DataView.Sort = bradavel.layout.data._Variables.static_attribute_File_Property;

                this.ctlDataGridView_Properties.DataSource = _DataView;

                // The column width follows the form width minus 10 pixels.
                this.ctlDataGridView_Properties.Columns[0].Width = base.Width - 10;
                // Selecting the first row raises SelectionChanged, which fills the value grid for
                // that row.
                this.ctlDataGridView_Properties.Rows[0].Selected = true;
                this.ctlDataGridView_Properties_CellClick(null, null);
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Shows the rows of one property. It filters a view of Tables[0] for the exact name, with
        /// quotes doubled, and hands a ToTable copy to the grid, so grid edits do not touch
        /// private_DataSet by themselves. An empty name leaves the grid as it was.
        /// </summary>
        private void Load_ctlGridDataTable_Values(string _Property)
        {
            try
            {
                if (_Property != "")
                {
                    DataView _DataView = new DataView(private_DataSet.Tables[0]);
                    _DataView.RowFilter = bradavel.layout.data._Variables.static_attribute_File_Property + " = '" + _Property.Replace("'", "''") + "'";

                    this.ctlGridDataTable_Values.DataSource = null;
                    this.ctlGridDataTable_Values.input_DataTable = _DataView.ToTable();
                    this.ctlGridDataTable_Values.input_AllowDelete = false;
                    this.ctlGridDataTable_Values.input_AllowAddNew = false;
                    // Only updates are allowed in this grid; properties are added and removed
                    // through the context menu instead.
                    this.ctlGridDataTable_Values.input_AllowUpdate = true;
                    this.ctlGridDataTable_Values.input_IDColumnHidden = false;
                    this.ctlGridDataTable_Values.input_WithDataMerge = false;
                    this.ctlGridDataTable_Values.input_WithRowSelectors = false;
                    this.ctlGridDataTable_Values.input_WithAutoSizeColumns = true;
                    this.ctlGridDataTable_Values.Load();

                    this.ctlGridDataTable_Values.SetLayout();
                    this.ctlGridDataTable_Values.DisplayLayout.Override.CellAppearance.FontData.SizeInPoints = 10;
                    this.ctlGridDataTable_Values.DisplayLayout.Bands[0].HeaderVisible = false;
                    this.ctlGridDataTable_Values.DisplayLayout.Bands[0].ColHeadersVisible = false;
                    // The property column is hidden because every row shown has the selected name.
                    // The column stays in the table, so AfterCellUpdate can still read it.
                    this.ctlGridDataTable_Values.DisplayLayout.Bands[0].Columns[bradavel.layout.data._Variables.static_attribute_File_Property].Hidden = true;
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Returns a new drop-down list of the distinct types in Tables[0], in sorted order. The
        /// distinct view is rebuilt when absent or when _Reload is true, and reused otherwise. For
        /// example, types int, string, int give int and string. When there are no types it returns
        /// null, so callers must accept having no list.
        /// </summary>
        private Infragistics.Win.ValueList GetTypes(bool _Reload)
        {
            Infragistics.Win.ValueList _Infragistics_Win_ValueList = new Infragistics.Win.ValueList();
            if (this.private_DataViewTypes == null || _Reload == true)
            {
                DataView _DataView = new DataView(this.private_DataSet.Tables[0]);
                _DataView.Sort = bradavel.layout.data._Variables.static_attribute_File_Type;
                // ToTable with distinct set keeps one row per type, in the order of the view's
                // sort.
                this.private_DataViewTypes = new DataView(_DataView.ToTable(true, bradavel.layout.data._Variables.static_attribute_File_Type));
            }

            if (this.private_DataViewTypes != null)
            {
                foreach (DataRowView _DataRowView in private_DataViewTypes)
                {
                    _Infragistics_Win_ValueList.ValueListItems.Add(_DataRowView[bradavel.layout.data._Variables.static_attribute_File_Type].ToString());
                }
            }

            if (_Infragistics_Win_ValueList.ValueListItems.Count == 0)
            {
                return null;
            }
            else
            {
                return _Infragistics_Win_ValueList;
            }
        }

        /// <summary>
        /// Returns the values found with one type, in sorted order, as a drop-down list, or null
        /// when there are none. The distinct type/value view is rebuilt when absent or on _Reload,
        /// and its RowFilter is set to the given type on each call; a null type is treated as
        /// empty. For example, pairs (color, red), (color, blue) and (size, 10) give blue and red
        /// for color.
        /// </summary>
        private Infragistics.Win.ValueList GetValues(string _Type, bool _Reload)
        {
            Infragistics.Win.ValueList _Infragistics_Win_ValueList = new Infragistics.Win.ValueList();
            if (this.private_DataViewValues == null || _Reload == true)
            {
                DataView _DataView = new DataView(this.private_DataSet.Tables[0]);
                _DataView.Sort = bradavel.layout.data._Variables.static_attribute_File_Value;
                this.private_DataViewValues = new DataView(_DataView.ToTable(true,
                    bradavel.layout.data._Variables.static_attribute_File_Type,
                    bradavel.layout.data._Variables.static_attribute_File_Value));
            }

            if (this.private_DataViewValues != null)
            {
                private_DataViewValues.RowFilter = bradavel.layout.data._Variables.static_attribute_File_Type + " = '" + (_Type ?? "").Replace("'", "''") + "'";

                foreach (DataRowView _DataRowView in private_DataViewValues)
                {
                    _Infragistics_Win_ValueList.ValueListItems.Add(_DataRowView[bradavel.layout.data._Variables.static_attribute_File_Value].ToString());
                }
            }

            if (_Infragistics_Win_ValueList.ValueListItems.Count == 0)
            {
                return null;
            }
            else
            {
                return _Infragistics_Win_ValueList;
            }
        }
        
        
        /// <summary>
        /// Disposes the container that owns the context menu, then lets the base form dispose the
        /// rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and places the controls and wires these handlers: the value grid's layout and
        /// row events, the save, browse and menu clicks, both text boxes, the splitter, and the
        /// form's load, shown and closing events. The constructor adds the remaining handlers after
        /// this call.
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
            this.ctlGridDataTable_Values = new bradavel.windows.controls.grids.ctlGridDataTable();
            this.ctlButton_Save = new bradavel.windows.controls.buttons.ctlButton();
            this.splitContainer_Languages = new System.Windows.Forms.SplitContainer();
            this.ctlDataGridView_Properties = new bradavel.windows.controls.grids.foundation.ctlDataGridView();
            this.contextMenuStrip_Layout = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ToolStripMenuItem_NewProperty = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_RenameProperty = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_DeleteProperty = new System.Windows.Forms.ToolStripMenuItem();
            this.ctlTextBox_SearchKeys = new bradavel.windows.controls.editors.ctlTextBox();
            this.cltButton_ctlTextBox_PathFile = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlTextBox_PathFile = new bradavel.windows.controls.editors.ctlTextBox();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Values)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Languages)).BeginInit();
            this.splitContainer_Languages.Panel1.SuspendLayout();
            this.splitContainer_Languages.Panel2.SuspendLayout();
            this.splitContainer_Languages.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlDataGridView_Properties)).BeginInit();
            this.contextMenuStrip_Layout.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_SearchKeys)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_PathFile)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlGridDataTable_Values
            // 
            this.ctlGridDataTable_Values.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridDataTable_Values.DisplayLayout.Appearance = appearance1;
            this.ctlGridDataTable_Values.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataTable_Values.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Values.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_Values.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridDataTable_Values.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_Values.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridDataTable_Values.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridDataTable_Values.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridDataTable_Values.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridDataTable_Values.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridDataTable_Values.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridDataTable_Values.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Values.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridDataTable_Values.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridDataTable_Values.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridDataTable_Values.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Values.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridDataTable_Values.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridDataTable_Values.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridDataTable_Values.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridDataTable_Values.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridDataTable_Values.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridDataTable_Values.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridDataTable_Values.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridDataTable_Values.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridDataTable_Values.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridDataTable_Values.Location = new System.Drawing.Point(3, 3);
            this.ctlGridDataTable_Values.Name = "ctlGridDataTable_Values";
            this.ctlGridDataTable_Values.Size = new System.Drawing.Size(768, 169);
            this.ctlGridDataTable_Values.TabIndex = 4;
            this.ctlGridDataTable_Values.Text = "ultraGrid1";
            this.ctlGridDataTable_Values.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ctlGridDataTable_Values_InitializeLayout);
            this.ctlGridDataTable_Values.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGridDataTable_Values_InitializeRow);
            // 
            // ctlButton_Save
            // 
            this.ctlButton_Save.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Save.Location = new System.Drawing.Point(707, 14);
            this.ctlButton_Save.Name = "ctlButton_Save";
            this.ctlButton_Save.Size = new System.Drawing.Size(67, 21);
            this.ctlButton_Save.TabIndex = 10;
            this.ctlButton_Save.Text = "Save";
            this.ctlButton_Save.UseVisualStyleBackColor = true;
            this.ctlButton_Save.Click += new System.EventHandler(this.ctlButton_Save_Click);
            // 
            // splitContainer_Languages
            // 
            this.splitContainer_Languages.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer_Languages.Location = new System.Drawing.Point(3, 40);
            this.splitContainer_Languages.Name = "splitContainer_Languages";
            this.splitContainer_Languages.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer_Languages.Panel1
            // 
            this.splitContainer_Languages.Panel1.Controls.Add(this.ctlDataGridView_Properties);
            this.splitContainer_Languages.Panel1.Controls.Add(this.ctlTextBox_SearchKeys);
            // 
            // splitContainer_Languages.Panel2
            // 
            this.splitContainer_Languages.Panel2.Controls.Add(this.ctlGridDataTable_Values);
            this.splitContainer_Languages.Size = new System.Drawing.Size(774, 394);
            this.splitContainer_Languages.SplitterDistance = 215;
            this.splitContainer_Languages.TabIndex = 9;
            this.splitContainer_Languages.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitContainer_Languages_SplitterMoved);
            // 
            // ctlDataGridView_Properties
            // 
            this.ctlDataGridView_Properties.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlDataGridView_Properties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ctlDataGridView_Properties.ContextMenuStrip = this.contextMenuStrip_Layout;
            this.ctlDataGridView_Properties.Location = new System.Drawing.Point(3, 29);
            this.ctlDataGridView_Properties.Name = "ctlDataGridView_Properties";
            this.ctlDataGridView_Properties.Size = new System.Drawing.Size(768, 183);
            this.ctlDataGridView_Properties.TabIndex = 3;
            this.ctlDataGridView_Properties.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.ctlDataGridView_Properties_CellClick);
            // 
            // contextMenuStrip_Layout
            // 
            this.contextMenuStrip_Layout.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem_NewProperty,
            this.ToolStripMenuItem_RenameProperty,
            this.ToolStripMenuItem_DeleteProperty});
            this.contextMenuStrip_Layout.Name = "contextMenuStrip_Layout";
            this.contextMenuStrip_Layout.Size = new System.Drawing.Size(166, 70);
            // 
            // ToolStripMenuItem_NewProperty
            // 
            this.ToolStripMenuItem_NewProperty.Name = "ToolStripMenuItem_NewProperty";
            this.ToolStripMenuItem_NewProperty.Size = new System.Drawing.Size(165, 22);
            this.ToolStripMenuItem_NewProperty.Text = "New Property";
            this.ToolStripMenuItem_NewProperty.Click += new System.EventHandler(this.ToolStripMenuItem_NewProperty_Click);
            // 
            // ToolStripMenuItem_RenameProperty
            // 
            this.ToolStripMenuItem_RenameProperty.Name = "ToolStripMenuItem_RenameProperty";
            this.ToolStripMenuItem_RenameProperty.Size = new System.Drawing.Size(165, 22);
            this.ToolStripMenuItem_RenameProperty.Text = "Rename Property";
            this.ToolStripMenuItem_RenameProperty.Click += new System.EventHandler(this.ToolStripMenuItem_RenameProperty_Click);
            // 
            // ToolStripMenuItem_DeleteProperty
            // 
            this.ToolStripMenuItem_DeleteProperty.Name = "ToolStripMenuItem_DeleteProperty";
            this.ToolStripMenuItem_DeleteProperty.Size = new System.Drawing.Size(165, 22);
            this.ToolStripMenuItem_DeleteProperty.Text = "Delete Property";
            this.ToolStripMenuItem_DeleteProperty.Click += new System.EventHandler(this.ToolStripMenuItem_DeleteProperty_Click);
            // 
            // ctlTextBox_SearchKeys
            // 
            this.ctlTextBox_SearchKeys.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_SearchKeys.Location = new System.Drawing.Point(3, 3);
            this.ctlTextBox_SearchKeys.Name = "ctlTextBox_SearchKeys";
            this.ctlTextBox_SearchKeys.Size = new System.Drawing.Size(768, 21);
            this.ctlTextBox_SearchKeys.TabIndex = 2;
            this.ctlTextBox_SearchKeys.TextChanged += new System.EventHandler(this.ctlTextBox_SearchKeys_TextChanged);
            // 
            // cltButton_ctlTextBox_PathFile
            // 
            this.cltButton_ctlTextBox_PathFile.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cltButton_ctlTextBox_PathFile.Location = new System.Drawing.Point(663, 14);
            this.cltButton_ctlTextBox_PathFile.Name = "cltButton_ctlTextBox_PathFile";
            this.cltButton_ctlTextBox_PathFile.Size = new System.Drawing.Size(38, 21);
            this.cltButton_ctlTextBox_PathFile.TabIndex = 8;
            this.cltButton_ctlTextBox_PathFile.Text = "...";
            this.cltButton_ctlTextBox_PathFile.UseVisualStyleBackColor = true;
            this.cltButton_ctlTextBox_PathFile.Click += new System.EventHandler(this.cltButton_ctlTextBox_PathFile_Click);
            // 
            // ctlTextBox_PathFile
            // 
            this.ctlTextBox_PathFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_PathFile.Location = new System.Drawing.Point(6, 14);
            this.ctlTextBox_PathFile.Name = "ctlTextBox_PathFile";
            this.ctlTextBox_PathFile.Size = new System.Drawing.Size(651, 21);
            this.ctlTextBox_PathFile.TabIndex = 7;
            this.ctlTextBox_PathFile.TextChanged += new System.EventHandler(this.ctlTextBox_PathFile_TextChanged);
            // 
            // frmStart
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 471);
            this.Controls.Add(this.ctlButton_Save);
            this.Controls.Add(this.splitContainer_Languages);
            this.Controls.Add(this.cltButton_ctlTextBox_PathFile);
            this.Controls.Add(this.ctlTextBox_PathFile);
            this.Name = "frmStart";
            this.Text = "frmStart";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmStart_FormClosing);
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            this.Controls.SetChildIndex(this.ctlTextBox_PathFile, 0);
            this.Controls.SetChildIndex(this.cltButton_ctlTextBox_PathFile, 0);
            this.Controls.SetChildIndex(this.splitContainer_Languages, 0);
            this.Controls.SetChildIndex(this.ctlButton_Save, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Values)).EndInit();
            this.splitContainer_Languages.Panel1.ResumeLayout(false);
            this.splitContainer_Languages.Panel1.PerformLayout();
            this.splitContainer_Languages.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Languages)).EndInit();
            this.splitContainer_Languages.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlDataGridView_Properties)).EndInit();
            this.contextMenuStrip_Layout.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_SearchKeys)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_PathFile)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
