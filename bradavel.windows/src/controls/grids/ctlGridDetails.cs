/*
 * Shows one parent record's details as an editable grid of key/value rows. Callers set
 * input_clsData, input_Parent and input_FilterCount, then call Load. Load initializes
 * return_clsDetailTables, adds a placeholder row for each mandatory or shown detail key that has
 * no row yet, binds the details table and selects the first row. The grid events then style each
 * row, lock its key, and attach dropdowns, templates or multiline editors from that key's settings
 * in the DetailKeys and DetailKeyValues views. The lookups in the handlers, CheckMandatorys and
 * LoadGrid set a shared view's RowFilter just before reading it, and leave that filter in place
 * afterwards.
 */
#region namespaces


using System;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using bradavel;
using bradavel.data.detailtables;
using bradavel.data;
using bradavel.foundation.settings;
using bradavel.foundation;
using bradavel.languages.foundation;
using bradavel.languages;
using bradavel.layout.windows;
using bradavel.layout;
using bradavel.resources;
using bradavel.users.data;
using bradavel.users.foundation;
using bradavel.users;
using bradavel.windows.controls.grids.misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid.ExcelExport;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using Infragistics.Shared;
using System.ComponentModel.Design;
using Infragistics.Excel;

#endregion

namespace bradavel.windows.controls.grids
{
    /// <summary>
    /// A details grid that relies on the grid members of its base class (DisplayLayout, Rows,
    /// DataSource and the grid events). Its column and table names all come from
    /// return_clsDetailTables. Load must run before the grid shows data, because only LoadGrid sets
    /// DataSource.
    /// </summary>
    public class ctlGridDetails :
        bradavel.windows.controls.grids.foundation.ctlGridDetails
    {
        #region Fields

        #region parameter fields
        /// <summary>
        /// Handed to return_clsDetailTables in Initialize before that object is initialized, so it
        /// must be set before Load is called.
        /// </summary>
        public clsData input_clsData;                       // Pass local clsData objects as pointer !!!
        /// <summary>
        /// Only passed on to clsMisc.ClickCellButton when a cell button is clicked.
        /// </summary>
        public Form input_Parent;                           // Pass the Calling Form as pointer
        /// <summary>
        /// Number of filter columns to show, counted from Filter01 up to Filter05. InitializeLayout
        /// and Resize handle only the values 0 to 5. Any other value leaves the filter columns'
        /// visibility and widths as they were. The division in Resize only happens in the 1 to 5
        /// branches, so zero never divides.
        /// </summary>
        public int input_FilterCount = 0;                   // Pass the number of filter columns
        #endregion
        #region return fields
        /// <summary>
        /// Holds the column names, the parent ID, and the details, detail key, key text and key
        /// value tables with their views. It is built with the current culture at construction, and
        /// Initialize fills it through Initialize(true).
        /// </summary>
        public clsDetailTables return_clsDetailTables = new clsDetailTables(bradavel.languages.foundation._Variables.static_currentCulture);
        public string return_LoadTime = null;
        #endregion
        #region local fields
        /// <summary>
        /// Gives localized texts with an English fallback for the Load exceptions and the
        /// mandatory-field message, and is passed on to ClickCellButton.
        /// </summary>
        clsLanguages private_clsLanguages = new clsLanguages();
        /// <summary>
        /// Used here only as an argument to clsMisc.ClickCellButton.
        /// </summary>
        clsSettings private_clsSettings = new clsSettings();
        /// <summary>
        /// GetLayout takes a layout key, a fallback value and a namespace. It returns an object
        /// that this class casts to Color.
        /// </summary>
        clsLayout private_clsLayout = new clsLayout();
        /// <summary>
        /// One container editor is shared by every multiline Value cell. Each multiline row in
        /// InitializeRow gives it new editing and rendering controls, and that change reaches every
        /// cell that points to it.
        /// </summary>
        UltraControlContainerEditor private_UltraControlContainerEditor = new UltraControlContainerEditor();
        #endregion

        #endregion
        #region Constructors

        /// <summary>
        /// The -= before each += keeps each handler from being attached twice to the same event by
        /// this constructor.
        /// </summary>
        public ctlGridDetails()
        {
            this.InitializeLayout -= new InitializeLayoutEventHandler(this.ctlGridDetails_InitializeLayout);
            this.InitializeLayout += new InitializeLayoutEventHandler(this.ctlGridDetails_InitializeLayout);
            this.InitializeRow -= new InitializeRowEventHandler(this.ctlGridDetails_InitializeRow);
            this.InitializeRow += new InitializeRowEventHandler(this.ctlGridDetails_InitializeRow);
            this.BeforeCellActivate -= new CancelableCellEventHandler(this.ctlGridDetails_BeforeCellActivate);
            this.BeforeCellActivate += new CancelableCellEventHandler(this.ctlGridDetails_BeforeCellActivate);
            this.AfterRowUpdate -= new RowEventHandler(this.ctlGridDetails_AfterRowUpdate);
            this.AfterRowUpdate += new RowEventHandler(this.ctlGridDetails_AfterRowUpdate);
            this.AfterRowsDeleted -= new EventHandler(this.ctlGridDetails_AfterRowsDeleted);
            this.AfterRowsDeleted += new EventHandler(this.ctlGridDetails_AfterRowsDeleted);
            this.AfterRowInsert -= new RowEventHandler(this.ctlGridDetails_AfterRowInsert);
            this.AfterRowInsert += new RowEventHandler(this.ctlGridDetails_AfterRowInsert);
            this.AfterCellUpdate -= new CellEventHandler(this.ctlGridDetails_AfterCellUpdate);
            this.AfterCellUpdate += new CellEventHandler(this.ctlGridDetails_AfterCellUpdate);
            this.Resize -= new EventHandler(this.ctlGridDetails_Resize);
            this.Resize += new EventHandler(this.ctlGridDetails_Resize);
            this.ClickCellButton -= new CellEventHandler(this.ctlGridDetails_ClickCellButton);
            this.ClickCellButton += new CellEventHandler(this.ctlGridDetails_ClickCellButton);
        }

        #endregion
        #region Overrides

        protected override void OnPaint(PaintEventArgs pe)
        {
            base.OnPaint(pe);
        }

        #endregion
        #region EventHandlers

        private void ctlGridDetails_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // A fixed empty row at the bottom is the only way to add rows, since the add-new box
            // is hidden.
            this.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnBottom;
            this.DisplayLayout.AddNewBox.Hidden = true;
            this.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
            this.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            // Names from return_clsDetailTables may carry square brackets, so "[ID]" becomes "ID"
            // to match the grid's column keys. The same stripping is used throughout this class.
            this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_ID.Replace("[", "").Replace("]", "")].Hidden = true;
            this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_Parent.Replace("[", "").Replace("]", "")].Hidden = true;
            // New rows from the add row default their parent key to input_ParentID, tying every
            // added detail to the current parent.
            this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_Parent.Replace("[", "").Replace("]", "")].DefaultCellValue = return_clsDetailTables.input_ParentID;
            // The column gets every key, so each stored key ID can be matched to a display text.
            // The add row later gets a narrower per-cell list from GetDetailKeys(false).
            this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ValueList = GetDetailKeys(true);
            this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Order.Replace("[", "").Replace("]", "")].Hidden = true;
            this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Description.Replace("[", "").Replace("]", "")].Hidden = true;
            this.DisplayLayout.Override.RowSizing = RowSizing.Free;
            // hide and show columns for filters
            if (this.input_FilterCount == 0)
            {
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter05.Replace("[", "").Replace("]", "")].Hidden = true;
            }
            if (this.input_FilterCount == 1)
            {
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter05.Replace("[", "").Replace("]", "")].Hidden = true;
            }
            if (this.input_FilterCount == 2)
            {
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter05.Replace("[", "").Replace("]", "")].Hidden = true;
            }
            if (this.input_FilterCount == 3)
            {
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Hidden = true;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter05.Replace("[", "").Replace("]", "")].Hidden = true;
            }
            if (this.input_FilterCount == 4)
            {
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter05.Replace("[", "").Replace("]", "")].Hidden = true;
            }
            if (this.input_FilterCount == 5)
            {
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Hidden = false;
                this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter05.Replace("[", "").Replace("]", "")].Hidden = false;
            }

            // Applies the column widths as soon as the columns exist. Resize ignores its
            // arguments, so nulls are passed.
            this.ctlGridDetails_Resize(null, null);
        }

        private void ctlGridDetails_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // Runs only on a row's first initialization. Locking, styling and default values are
            // therefore applied once, not every time the row refreshes.
            if (!e.ReInitialize)
            {
                // Rows that already exist get their key locked and their value cell prepared. The
                // fixed add row instead gets a list of keys it may still use.
                if (!e.Row.IsAddRow)
                {
                    // The key of an existing row is shown as read-only text that blends into the
                    // grid background. The last Activation assignment below (NoEdit) is the one
                    // that stays.
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Activation = Activation.Disabled;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BackColor = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BackColor2 = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.ForeColor = (Color)private_clsLayout.GetLayout(
                        "ctlGridDetails.DisplayLayout.Appearance.ForeColor",
                        this.DisplayLayout.Appearance.ForeColor,
                        _Variables.static_LayoutNamespace);
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BorderColor = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BorderColor2 = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor2 = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.ForeColor = (Color)private_clsLayout.GetLayout(
                        "ctlGridDetails.DisplayLayout.Appearance.ForeColor", 
                        this.DisplayLayout.Appearance.ForeColor, 
                        _Variables.static_LayoutNamespace);
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor2 = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor2 = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.ForeColor = (Color)private_clsLayout.GetLayout(
                        "ctlGridDetails.DisplayLayout.Appearance.ForeColor",
                        this.DisplayLayout.Appearance.ForeColor,
                        _Variables.static_LayoutNamespace);
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor2 = this.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Activation = Activation.NoEdit;
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].TabStop = DefaultableBoolean.False;

                    // Narrows the shared DetailKeys view to this row's key. For example, column
                    // "ID" and key 7 give the filter "ID = 7".
                    return_clsDetailTables.return_DataView_DetailKeys.RowFilter =
                        return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "") + " = " + e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value;
                    // The key's settings are read only when the filter finds exactly one key row.
                    // With zero or several matches the row gets no border, default or template.
                    if (return_clsDetailTables.return_DataView_DetailKeys.Count == 1)
                    {
                        // The mandatory flag is compared as the string "1". Mandatory keys get the
                        // layout's IsNotNullable border color in all three appearances, with the
                        // current border as fallback.
                        if (return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_IsMandatory.Replace("[", "").Replace("]", "")].ToString() == "1")
                        {
                            e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BorderColor = (Color)private_clsLayout.GetLayout(
                                "ctlGridDetails.IsNotNullable.BorderColor",
                                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BorderColor,
                                _Variables.static_LayoutNamespace);
                            e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor = (Color)private_clsLayout.GetLayout(
                                "ctlGridDetails.IsNotNullable.BorderColor",
                                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor,
                                _Variables.static_LayoutNamespace);
                            e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor = (Color)private_clsLayout.GetLayout(
                                "ctlGridDetails.IsNotNullable.BorderColor",
                                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor,
                                _Variables.static_LayoutNamespace);
                        }
                        // The key's default is written only when it is non-empty and the cell is
                        // still empty, so a stored value is never overwritten.
                        if (return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_DefaultValue.Replace("[", "").Replace("]", "")].ToString() != "" &&
                            e.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Value.ToString() == "")
                        {
                            e.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Value = return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_DefaultValue.Replace("[", "").Replace("]", "")].ToString();
                        }
                        clsMisc _clsMisc = new clsMisc();
                        // clsMisc applies the key's Template text to the Value cell, for example
                        // "{time}", which AfterCellUpdate also checks.
                        _clsMisc.SetCellTemplate(e.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")], return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_Template.Replace("[", "").Replace("]", "")].ToString());
                    }

                    // When the key has rows in DetailKeyValues, the Value cell gets a dropdown of
                    // them. GetDetailKeysValues sets the same filter again before reading.
                    return_clsDetailTables.return_DataView_DetailKeyValues.RowFilter =
                        return_clsDetailTables.input_DetailKeyValues_Column_FK_DetailKey + " = " + e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value;
                    if (return_clsDetailTables.return_DataView_DetailKeyValues.Count != 0)
                    {
                        e.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].ValueList = GetDetailKeysValues(Convert.ToInt32(e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value.ToString()));
                    }

                }
                else
                {
                    // The add row can only pick keys that allow multiple rows or are not used yet
                    // in the grid.
                    e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ValueList = GetDetailKeys(false);
                }
                // Runs for existing rows and the add row alike, but only when a key is set. On
                // first initialization the add row's key is normally empty, so it skips this.
                if (e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value.ToString() != "")
                {
                    return_clsDetailTables.return_DataView_DetailKeys.RowFilter =
                        return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "") + " = " + e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value;
                    // The key view is filtered again here because the lookup above only runs for
                    // existing rows.
                    if (return_clsDetailTables.return_DataView_DetailKeys.Count == 1)
                    {
                        // IsMultiline is read as text, turned into a 16-bit number, then into a
                        // bool. So "1" gives true and "0" gives false.
                        if (Convert.ToBoolean(Convert.ToInt16(return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_IsMultiline.Replace("[", "").Replace("]", "")].ToString())))
                        {
                            // New editing and rendering text editors are created for each
                            // multiline row and placed into the shared container editor.
                            UltraTextEditor _UltraTextEditor_EditingControl = new UltraTextEditor();
                            UltraTextEditor _UltraTextEditor_RenderingControl = new UltraTextEditor();
                            private_UltraControlContainerEditor.EditingControl = _UltraTextEditor_EditingControl;
                            _UltraTextEditor_EditingControl.Multiline = true;
                            _UltraTextEditor_EditingControl.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
                            _UltraTextEditor_EditingControl.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
                            _UltraTextEditor_EditingControl.UseOsThemes = DefaultableBoolean.False;
                            // Lines do not wrap, so long lines stay as entered, and the vertical
                            // scrollbar handles the height.
                            _UltraTextEditor_EditingControl.WordWrap = false;
                            private_UltraControlContainerEditor.RenderingControl = _UltraTextEditor_RenderingControl;
                            _UltraTextEditor_RenderingControl.Multiline = true;
                            _UltraTextEditor_RenderingControl.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
                            _UltraTextEditor_RenderingControl.Scrollbars = System.Windows.Forms.ScrollBars.Vertical;
                            _UltraTextEditor_RenderingControl.UseOsThemes = DefaultableBoolean.False;
                            _UltraTextEditor_RenderingControl.WordWrap = false;
                            e.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].EditorComponent = private_UltraControlContainerEditor;
                            // A fixed height of 100 gives room for several lines. RowSizing.Free,
                            // set in InitializeLayout, lets this row differ from the others.
                            e.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Row.Height = 100;
                        }
                        // The template is applied whether or not the key is multiline.
                        clsMisc _clsMisc = new clsMisc();
                        _clsMisc.SetCellTemplate(e.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")],
                             return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_Template.Replace("[", "").Replace("]", "")].ToString());
                    }
                }
            }
        }

        /// <summary>
        /// When a Value cell is about to become active, it gets the value dropdown for its row's
        /// current key. If that key has no listed values, its template is applied instead. This way
        /// the add row picks up the right list once a key has been chosen.
        /// </summary>
        private void ctlGridDetails_BeforeCellActivate(object sender, CancelableCellEventArgs e)
        {
            if (e.Cell != null)
            {
                // Only the Value column is handled. The column's string form is compared with the
                // bracket-free Value column name.
                if (e.Cell.Column.ToString() == return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")) 
                {
                    // Both a null and an empty key skip the lookup. The key text is parsed with
                    // Convert.ToInt32 below, so it is expected to be a whole number.
                    if (e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value != null)
                    {
                        if (e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value.ToString() != "")
                        {
                            Infragistics.Win.ValueList _ValueList = GetDetailKeysValues(Convert.ToInt32(e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value.ToString())); 
                            // GetDetailKeysValues returns null when the key has no listed values.
                            // Only then is the template applied.
                            if (_ValueList != null)
                            {
                                e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].ValueList = _ValueList;
                            }
                            else
                            {
                                // Filters the key view to this row's key so its Template can be
                                // read. A template is applied only when exactly one key row
                                // matches.
                                return_clsDetailTables.return_DataView_DetailKeys.RowFilter =
                                    return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "") + " = " + e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value;
                                if (return_clsDetailTables.return_DataView_DetailKeys.Count == 1)
                                {
                                    clsMisc _clsMisc = new clsMisc();
                                    _clsMisc.SetCellTemplate(e.Cell, 
                                        return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_Template.Replace("[", "").Replace("]", "")].ToString());
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Gives the freshly added row a temporary ID and an order number before it is shown as a
        /// normal row.
        /// </summary>
        private void ctlGridDetails_AfterRowInsert(object sender, RowEventArgs e)
        {
            // The check skips rows whose IsAddRow is false.
            if (e.Row.IsAddRow)
            {
                // Rows not yet saved get negative temporary IDs, one below the lowest ID in the
                // table, so they cannot clash with stored positive IDs or other temporary IDs.
                // With 3 rows in the table the new row gets order 4. The count includes rows
                // marked Deleted, and LoadGrid also uses negative IDs from -1 upward.
                e.Row.Cells[return_clsDetailTables.input_Details_Column_ID.Replace("[", "").Replace("]", "")].Value = GetNextTemporaryID();
                e.Row.Cells[return_clsDetailTables.input_Details_Column_Order.Replace("[", "").Replace("]", "")].Value = (return_clsDetailTables.return_DataTable_Details.Rows.Count + 1);
            }
        }

        /// <summary>
        /// Scans every row, including deleted ones, for the smallest ID and returns one less. The
        /// minimum starts at 0, so the result is always at most -1. For example, IDs 5, -1 and -3
        /// give -4, and an empty table gives -1.
        /// </summary>
        private int GetNextTemporaryID()
        {
            int minID = 0;
            string idColumn = return_clsDetailTables.input_Details_Column_ID.Replace("[", "").Replace("]", "");
            foreach (DataRow _DataRow in return_clsDetailTables.return_DataTable_Details.Rows)
            {
                // A deleted DataRow only lets its Original version be read. Reading Current would
                // throw, so deleted rows are read as Original. This keeps their IDs from being
                // reused.
                DataRowVersion version = _DataRow.RowState == DataRowState.Deleted ? DataRowVersion.Original : DataRowVersion.Current;
                object value = _DataRow[idColumn, version];
                // Null and DBNull IDs are skipped, so a row without an ID does not affect the
                // result.
                if (value != null && value != DBNull.Value && Convert.ToInt32(value) < minID)
                {
                    minID = Convert.ToInt32(value);
                }
            }
            return minID - 1;
        }

        /// <summary>
        /// Once an existing row is committed, its key cell is locked and styled as in
        /// InitializeRow, and its list is widened back to all keys. The add row instead gets a
        /// fresh list of the keys still free.
        /// </summary>
        private void ctlGridDetails_AfterRowUpdate(object sender, RowEventArgs e)
        {
            if (!e.Row.IsAddRow)
            {
                // The same styling as InitializeRow, repeated because a row committed from the add
                // row has only just become a normal row.
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Activation = Activation.Disabled;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BackColor = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BackColor2 = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.ForeColor = (Color)private_clsLayout.GetLayout(
                    "ctlGridDetails.DisplayLayout.Appearance.ForeColor",
                    this.DisplayLayout.Appearance.ForeColor,
                    _Variables.static_LayoutNamespace);
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BorderColor = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Appearance.BorderColor2 = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor2 = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.ForeColor = (Color)private_clsLayout.GetLayout(
                    "ctlGridDetails.DisplayLayout.Appearance.ForeColor",
                    this.DisplayLayout.Appearance.ForeColor,
                    _Variables.static_LayoutNamespace);
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor2 = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor2 = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.ForeColor = (Color)private_clsLayout.GetLayout(
                    "ctlGridDetails.DisplayLayout.Appearance.ForeColor",
                    this.DisplayLayout.Appearance.ForeColor,
                    _Variables.static_LayoutNamespace);
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor2 = this.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Activation = Activation.NoEdit;
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].TabStop = DefaultableBoolean.False;
                // The full key list means the key this row now uses can still be matched to its
                // display text.
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ValueList = GetDetailKeys(true);
            }
            else
            {
                // The list is rebuilt after each update, so a single-use key that was just saved
                // drops out of the choices.
                e.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ValueList = GetDetailKeys(false);
            }
        }

        private void ctlGridDetails_AfterRowsDeleted(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// For keys whose template is "{time}", digits typed into a Value cell become a
        /// colon-separated time.
        /// </summary>
        private void ctlGridDetails_AfterCellUpdate(object sender, CellEventArgs e)
        {
            if (e.Cell.Column.ToString() == return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", ""))
            {
                // Without a key there is no template to check, so an empty key leaves the value
                // unchanged.
                if (e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value.ToString() != "")
                {
                    return_clsDetailTables.return_DataView_DetailKeys.RowFilter =
                        return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "") + " = " + e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value;
                    if (return_clsDetailTables.return_DataView_DetailKeys.Count == 1)
                    {
                        // The template is compared with the literal "{time}". Other templates are
                        // not reformatted here.
                        if (return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_Template.Replace("[", "").Replace("]", "")].ToString() == "{time}")
                        {
                            // Four digits are read as hours and minutes, so "0930" becomes
                            // "09:30". If the assignment raises this event again, the new length
                            // of 5 matches neither branch.
                            if (e.Cell.Value.ToString().Length == 4)
                            {
                                e.Cell.Value = e.Cell.Value.ToString().Substring(0, 2) + ":" + e.Cell.Value.ToString().Substring(2, 2);
                            }
                            else
                            {
                                // Six digits are read as hours, minutes and seconds, so "093015"
                                // becomes "09:30:15". Any other length is left as typed.
                                if (e.Cell.Value.ToString().Length == 6)
                                {
                                    e.Cell.Value =
                                        e.Cell.Value.ToString().Substring(0, 2) + ":" +
                                        e.Cell.Value.ToString().Substring(2, 2) + ":" +
                                        e.Cell.Value.ToString().Substring(4, 2);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Splits the grid width between the key, value and visible filter columns. Integer
        /// division can leave a few pixels unused.
        /// </summary>
        private void ctlGridDetails_Resize(object sender, EventArgs e)
        {
            // Before Load binds data there are no columns, and the lookups by name below would
            // fail.
            if (this.DisplayLayout.Bands[0].Columns.Count != 0)
            {
                // 25 pixels are set aside for the vertical scrollbar.
                int width = this.Width - 25; // Scrollbar offset
                if (this.input_FilterCount == 0)
                {
                    // Without filters the key gets a quarter and the value three quarters. A grid
                    // 425 wide gives width 400, so the key gets 100 and the value 300.
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Width = width / 4;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Width = (width / 4) * 3;
                }
                if (this.input_FilterCount == 1)
                {
                    // With filters, the value column gives up a quarter, which is shared among the
                    // filters. For width 400 and 2 filters: key 100, value 200, each filter 100 /
                    // 2 = 50.
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Width = width / 4;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Width = (width / 4) * 2;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                }
                if (this.input_FilterCount == 2)
                {
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Width = width / 4;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Width = (width / 4) * 2;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                }
                if (this.input_FilterCount == 3)
                {
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Width = width / 4;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Width = (width / 4) * 2;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                }
                if (this.input_FilterCount == 4)
                {
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Width = width / 4;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Width = (width / 4) * 2;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                }
                if (this.input_FilterCount == 5)
                {
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Width = width / 4;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].Width = (width / 4) * 2;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter01.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter02.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter03.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter04.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                    this.DisplayLayout.Bands[0].Columns[return_clsDetailTables.input_Details_Column_Filter05.Replace("[", "").Replace("]", "")].Width = (width / 4) / this.input_FilterCount;
                }
            }
        }

        /// <summary>
        /// Hands a cell button click to clsMisc together with the row key's template, the language
        /// and settings objects, the parent form and this grid.
        /// </summary>
        private void ctlGridDetails_ClickCellButton(object sender, CellEventArgs e)
        {
            return_clsDetailTables.return_DataView_DetailKeys.RowFilter =
                                return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "") + " = " + e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value;
            // The click is passed on only when exactly one key row matches. Otherwise it is
            // ignored.
            if (return_clsDetailTables.return_DataView_DetailKeys.Count == 1)
            {
                clsMisc _clsMisc = new clsMisc();
                // The name passed is the type's full name, the control name and the key ID joined
                // with dots. For example, a grid named grid1 and key 7 give
                // "bradavel.windows.controls.grids.ctlGridDetails.grid1.7".
                _clsMisc.ClickCellButton(
                    e.Cell,
                    return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_Template.Replace("[", "").Replace("]", "")].ToString(),
                    private_clsLanguages,
                    private_clsSettings,
                    this.GetType().FullName + "." + this.Name + "." + e.Cell.Row.Cells[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Value,
                    this.input_Parent,
                    this);
            }

        }

        #endregion
        #region Functions

        /// <summary>
        /// The one public entry that fills the grid. It throws with a localized message when either
        /// step reports failure. Initialize and LoadGrid as shown always return true.
        /// </summary>
        public void Load()
        {
            // Initialize must come first, because LoadGrid reads the tables and views that
            // return_clsDetailTables prepares.
            if (!Initialize())
            {
                throw new Exception(this.Name + " " + private_clsLanguages.GetText("ctlGrid.Load.FailedToInitialize", bradavel.foundation._Variables.static_LanguageNamespace, "failed to initialize") + " !");
            }
            if (!LoadGrid())
            {
                throw new Exception(this.Name + " " + private_clsLanguages.GetText("ctlGrid.Load.FailedToLoad", bradavel.foundation._Variables.static_LanguageNamespace, "failed to load") + " !");
            }
            // Selects the first row when there is data. With no rows nothing is selected.
            if (this.Rows.Count != 0)
            {
                this.Rows[0].Selected = true;
            }
        }

        /// <summary>
        /// Returns false at the first row that is not deleted, has an empty Value, and whose key is
        /// flagged mandatory. It also returns false when nothing is bound. _WithMessage decides
        /// whether a message box is shown first.
        /// </summary>
        public bool CheckMandatorys(bool _WithMessage)
        {
            if (this.DataSource == null)
            {
                return false;
            }
            // DataSource is cast to DataTable, which is what LoadGrid binds.
            foreach (DataRow _DataRow in ((DataTable)this.DataSource).Rows)
            {
                // Deleted rows are skipped, since their current values cannot be read and they no
                // longer count.
                if (_DataRow.RowState != DataRowState.Deleted)
                {
                    // A DBNull value turns into "" through ToString, so null and empty values both
                    // count as missing.
                    if (_DataRow[return_clsDetailTables.input_Details_Column_Value.Replace("[", "").Replace("]", "")].ToString() == "")
                    {
                        return_clsDetailTables.return_DataView_DetailKeys.RowFilter =
                            return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "") + " = " + _DataRow[return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].ToString();
                        // Rows whose key does not match exactly one key row are not checked and
                        // pass.
                        if (return_clsDetailTables.return_DataView_DetailKeys.Count == 1)
                        {
                            if (return_clsDetailTables.return_DataView_DetailKeys[0][return_clsDetailTables.input_DetailKeys_Column_IsMandatory.Replace("[", "").Replace("]", "")].ToString() == "1")
                            {
                                // The message refers to the red border, which InitializeRow gives
                                // to mandatory key cells through the IsNotNullable layout color.
                                if (_WithMessage) MessageBox.Show(private_clsLanguages.GetText("ctlGridDetails.IsMandatory.Value.Empty", bradavel.foundation._Variables.static_LanguageNamespace, "Please fill all mandatory fields (red border)"), bradavel.foundation._Variables.static_Name);
                                return false;
                            }
                        }
                    }
                }
            }
            // Reached only when no mandatory value was found empty.
            return true;
        }

        /// <summary>
        /// Prepares return_clsDetailTables for LoadGrid.
        /// </summary>
        private bool Initialize()
        {
            return_clsDetailTables.input_clsData = this.input_clsData;
            // The tables are reinitialized when they are not ready, or when the grid has nothing
            // bound yet. Calling Load again on an already bound grid keeps the existing tables and
            // their unsaved changes.
            if ((!return_clsDetailTables.return_IsInitialized) ||
                (this.DataSource == null))
            {
                return_clsDetailTables.Initialize(true);
            }
            // Always reports success. A failure inside Initialize(true) would surface as an
            // exception instead.
            return true;
        }

        /// <summary>
        /// Makes sure every mandatory or shown key has a details row for the current parent, then
        /// binds the details table. Existing detail rows are kept as they are.
        /// </summary>
        private bool LoadGrid()
        {
            // Counts every key that passes the filter, including keys that already have a row. So
            // if only the second key lacks a row, its placeholder ID is -2.
            int detailKeyOrder = 0;
            // Keeps keys flagged mandatory or shown. With plain column names this gives
            // "IsMandatory = 1 OR IsShown = 1".
            return_clsDetailTables.return_DataView_DetailKeys.RowFilter =
                return_clsDetailTables.input_DetailKeys_Column_IsMandatory.Replace("[", "").Replace("]", "") + " = 1 OR " + 
                return_clsDetailTables.input_DetailKeys_Column_IsShown.Replace("[", "").Replace("]", "") + " = 1";
            foreach (DataRowView _DataRowView in return_clsDetailTables.return_DataView_DetailKeys)
            {
                detailKeyOrder++;
                // Narrows the shared details view to rows using this key.
                return_clsDetailTables.return_DataView_Details.RowFilter =
                    return_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "") + " = " + _DataRowView[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")];
                // A placeholder is added only when no row uses the key yet, so calling this more
                // than once on the same tables adds no duplicates.
                if (return_clsDetailTables.return_DataView_Details.Count == 0)
                {
                    // Rows.Add is positional, so the details table must have exactly these eleven
                    // columns in this order. First come the negative ID, the parent ID and the key
                    // ID, and the key's Order goes into the tenth column.
                    return_clsDetailTables.return_DataTable_Details.Rows.Add(
                        detailKeyOrder * -1,
                        return_clsDetailTables.input_ParentID,
                        _DataRowView[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")],
                        null, null, null, null, null, null,
                        _DataRowView[return_clsDetailTables.input_DetailKeys_Column_Order.Replace("[", "").Replace("]", "")],
                        null
                        );
                }
            }
            // Binding here is what fires InitializeLayout and InitializeRow for the new rows.
            this.DataSource = return_clsDetailTables.return_DataTable_Details;
            return true;
        }

        /// <summary>
        /// Builds a key dropdown. The stored value is the key ID and the shown text is the key's
        /// single text row, or its Key column when there is not exactly one text row. Mandatory
        /// keys are drawn in red. It returns null when nothing is bound or no key qualifies, and
        /// callers assign the result directly.
        /// </summary>
        private ValueList GetDetailKeys(bool _GetAll)
        {
            ValueList _ValueList = new ValueList();
            if (this.DataSource != null)
            {
                // With _GetAll false, a key is offered if it allows multiple rows, or if no
                // current row in the grid uses it yet.
                if (!_GetAll)
                {
                    // A new DataView shows current rows by default, so keys used only by deleted
                    // rows become available again.
                    DataView _DataView_AlreadySelectedDetailKeys = new DataView((DataTable)this.DataSource);
                    foreach (DataRow _DataRow_DetailKeys in return_clsDetailTables.return_DataTable_DetailKeys.Rows)
                    {
                        // Keys with IsMultiple "1" are offered no matter how often they are
                        // already used.
                        if (_DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_IsMultiple.Replace("[", "").Replace("]", "")].ToString() == "1")
                        {
                            return_clsDetailTables.return_DataView_DetailKeyTexts.RowFilter =
                                return_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey + " = " + _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString();
                            ValueListItem _ValueListItem;
                            // Exactly one text row is needed to use its Text. With none or
                            // several, the raw Key column is shown instead.
                            if (return_clsDetailTables.return_DataView_DetailKeyTexts.Count == 1)
                            {
                                _ValueListItem = new ValueListItem(
                                   _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString(),
                                   return_clsDetailTables.return_DataView_DetailKeyTexts[0][return_clsDetailTables.input_DetailKeyTexts_Column_Text.Replace("[", "").Replace("]", "")].ToString());
                            }
                            else
                            {
                                _ValueListItem = new ValueListItem(
                                   _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString(),
                                   _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_Key.Replace("[", "").Replace("]", "")].ToString());
                            }
                            // Red text marks mandatory keys in the dropdown, matching the red
                            // border used for their cells.
                            if (_DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_IsMandatory.Replace("[", "").Replace("]", "")].ToString() == "1")
                            {
                                _ValueListItem.Appearance.ForeColor = Color.Red;
                            }
                            _ValueList.ValueListItems.Add(_ValueListItem);
                        }
                        else
                        {
                            // Looks for any grid row already using this key. Only unused
                            // single-use keys are added below.
                            _DataView_AlreadySelectedDetailKeys.RowFilter = return_clsDetailTables.input_Details_Column_FK_DetailKey + " = " + _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString();
                            if (_DataView_AlreadySelectedDetailKeys.Count == 0)
                            {
                                return_clsDetailTables.return_DataView_DetailKeyTexts.RowFilter = return_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey + " = " + _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString();
                                ValueListItem _ValueListItem;
                                if (return_clsDetailTables.return_DataView_DetailKeyTexts.Count == 1)
                                {
                                    _ValueListItem = new ValueListItem(
                                       _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString(),
                                       return_clsDetailTables.return_DataView_DetailKeyTexts[0][return_clsDetailTables.input_DetailKeyTexts_Column_Text.Replace("[", "").Replace("]", "")].ToString());
                                }
                                else
                                {
                                    _ValueListItem = new ValueListItem(
                                       _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString(),
                                       _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_Key.Replace("[", "").Replace("]", "")].ToString());
                                }
                                if (_DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_IsMandatory.Replace("[", "").Replace("]", "")].ToString() == "1")
                                {
                                    _ValueListItem.Appearance.ForeColor = Color.Red;
                                }
                                _ValueList.ValueListItems.Add(_ValueListItem);
                            }
                        }
                    }
                }
                else
                {
                    // With _GetAll true, every key row is listed, whatever its IsMultiple flag or
                    // use.
                    foreach (DataRow _DataRow_DetailKeys in return_clsDetailTables.return_DataTable_DetailKeys.Rows)
                    {
                        return_clsDetailTables.return_DataView_DetailKeyTexts.RowFilter =
                            return_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey + " = " + _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString();
                        ValueListItem _ValueListItem;
                        if (return_clsDetailTables.return_DataView_DetailKeyTexts.Count == 1)
                        {
                            _ValueListItem = new ValueListItem(
                               _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString(),
                               return_clsDetailTables.return_DataView_DetailKeyTexts[0][return_clsDetailTables.input_DetailKeyTexts_Column_Text.Replace("[", "").Replace("]", "")].ToString());
                        }
                        else
                        {
                            _ValueListItem = new ValueListItem(
                               _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].ToString(),
                               _DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_Key.Replace("[", "").Replace("]", "")].ToString());
                        }
                        if (_DataRow_DetailKeys[return_clsDetailTables.input_DetailKeys_Column_IsMandatory.Replace("[", "").Replace("]", "")].ToString() == "1")
                        {
                            _ValueListItem.Appearance.ForeColor = Color.Red;
                        }
                        _ValueList.ValueListItems.Add(_ValueListItem);
                    }
                }
            }
            // An empty list becomes null, so the cell or column it is assigned to has no dropdown
            // at all.
            if (_ValueList.ValueListItems.Count == 0)
            {
                return null;
            }
            else
            {
                return _ValueList;
            }

        }

        /// <summary>
        /// Lists a key's allowed values, with the Key column as the stored value and the Value
        /// column as the shown text. It returns null when nothing is bound or the key has no value
        /// rows. InitializeRow and BeforeCellActivate rely on this null to choose between a
        /// dropdown and a template.
        /// </summary>
        private ValueList GetDetailKeysValues(int _DetailKeyID)
        {
            ValueList _ValueList = new ValueList();
            if (this.DataSource != null)
            {
                // The filter is set by the key ID passed in. For example, key 7 gives "<FK column>
                // = 7".
                return_clsDetailTables.return_DataView_DetailKeyValues.RowFilter =
                                   return_clsDetailTables.input_DetailKeyValues_Column_FK_DetailKey + " = " + _DetailKeyID.ToString();
                if (return_clsDetailTables.return_DataView_DetailKeyValues.Count != 0)
                {
                    foreach (DataRowView _DataRowView_DetailKeyValues in return_clsDetailTables.return_DataView_DetailKeyValues)
                    {
                        // ValueListItems.Add takes the stored value first and the display text
                        // second.
                        _ValueList.ValueListItems.Add(
                            _DataRowView_DetailKeyValues[return_clsDetailTables.input_DetailKeyValues_Column_Key.Replace("[", "").Replace("]", "")].ToString(),
                            _DataRowView_DetailKeyValues[return_clsDetailTables.input_DetailKeyValues_Column_Value.Replace("[", "").Replace("]", "")].ToString());
                    }
                }
            }
            if (_ValueList.ValueListItems.Count == 0)
            {
                return null;
            }
            else
            {
                return _ValueList;
            }
        }

        /// <summary>
        /// Builds the same kind of list as the overload above, but from whatever RowFilter the
        /// shared key values view last had, without setting one.
        /// </summary>
        private ValueList GetDetailKeysValues()
        {
            ValueList _ValueList = new ValueList();
            if (this.DataSource != null)
            {
                // With no filter ever set, the view shows every key value row.
                if (return_clsDetailTables.return_DataView_DetailKeyValues.Count != 0)
                {
                    foreach (DataRowView _DataRowView_DetailKeyValues in return_clsDetailTables.return_DataView_DetailKeyValues)
                    {
                        _ValueList.ValueListItems.Add(
                            _DataRowView_DetailKeyValues[return_clsDetailTables.input_DetailKeyValues_Column_Key.Replace("[", "").Replace("]", "")].ToString(),
                            _DataRowView_DetailKeyValues[return_clsDetailTables.input_DetailKeyValues_Column_Value.Replace("[", "").Replace("]", "")].ToString());
                    }
                }
            }
            if (_ValueList.ValueListItems.Count == 0)
            {
                return null;
            }
            else
            {
                return _ValueList;
            }
        }

        #endregion
    }
}
