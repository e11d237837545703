/*
 * ctlGridAttributes
 * 
 * This grid can be used to maintain records with grid attributes.
 * The grid / controll show all columns of a table from a database.
 * The mandatory fields are red-bordered, the value of a ID_COLUMN, if greater than zero, 
 * is loaded into the grid and the user can change the value.
*/


using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Data;

using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Win.UltraWinEditors;


namespace bradavel.windows.controls.grids
{
    public partial class ctlGridAttributes : bradavel.windows.controls.grids.foundation.ctlGridAttributes
    {

        /// <summary>
        /// Each handler is detached before it is attached, so each of the eight event pairs ends up
        /// with exactly one subscription from this constructor. All of the grid's
        /// attribute-specific behaviour comes from these handlers; the base grid only supplies the
        /// display and the input_RowHeight value.
        /// </summary>
        public ctlGridAttributes()
        {

            base.InitializeLayout  -= new InitializeLayoutEventHandler (ctlGridAttributes_InitializeLayout);
            base.InitializeLayout  += new InitializeLayoutEventHandler (ctlGridAttributes_InitializeLayout);

            base.InitializeRow     -= new InitializeRowEventHandler    (ctlGridAttributes_InitializeRow);
            base.InitializeRow     += new InitializeRowEventHandler    (ctlGridAttributes_InitializeRow);

            base.BeforeCellActivate-= new CancelableCellEventHandler   (ctlGridAttributes_BeforeCellActivate);
            base.BeforeCellActivate+= new CancelableCellEventHandler   (ctlGridAttributes_BeforeCellActivate);

            base.AfterRowUpdate    -= new RowEventHandler              (ctlGridAttributes_AfterRowUpdate);
            base.AfterRowUpdate    += new RowEventHandler              (ctlGridAttributes_AfterRowUpdate);

            base.AfterRowsDeleted  -= new EventHandler                 (ctlGridAttributes_AfterRowsDeleted);
            base.AfterRowsDeleted  += new EventHandler                 (ctlGridAttributes_AfterRowsDeleted);

            base.Resize            -= new EventHandler                 (ctlGridAttributes_Resize);
            base.Resize            += new EventHandler                 (ctlGridAttributes_Resize);

            base.ClickCellButton   -= new CellEventHandler             (ctlGridAttributes_ClickCellButton);
            base.ClickCellButton   += new CellEventHandler             (ctlGridAttributes_ClickCellButton);

            base.AfterCellUpdate   -= new CellEventHandler             (ctlGridAttributes_AfterCellUpdate);
            base.AfterCellUpdate   += new CellEventHandler             (ctlGridAttributes_AfterCellUpdate);

        }


        #region PUBLIC VARIABLES


        //From outside
        public bradavel.data.clsData               input_clsData;

        /// <summary>
        /// Used only when the cell button opens the text editor. If this form is an MDI child, its
        /// MdiParent becomes the editor's parent. If this field is null, the handler walks up this
        /// control's own parents instead.
        /// </summary>
        public System.Windows.Forms.Form            input_Parent; //If this parent already messages, then use this to
                                                                  //show messages in the right parent.

        public int                                  input_ID                = 0;
        /// <summary>
        /// Name of the key column of input_Table. Initialize and the UPDATE in Save use it in their
        /// WHERE clause, and the INSERT in Save leaves this column out of its column list. Brackets
        /// are stripped wherever it is used, so "ID" and "[ID]" behave the same.
        /// </summary>
        public string                               input_Attribute_ID      = "ID";
        /// <summary>
        /// InitializeRow hides a row when the row's Text cell equals an entry. CheckMandatorys and
        /// Save skip the mandatory test when the row's Name cell equals an entry. With no display
        /// text from input_ColumnsTexts, Text equals Name and both tests match the same entries.
        /// CheckMandatorys and Save call Contains on this list without a null check.
        /// </summary>
        public List<string>                         input_ColumnsHidden     = new List<string>();
        /// <summary>
        /// Pairs of column name and default value. Element 0 is compared with the Name cell, and
        /// element 1 is written into the Value cell only while that cell is an empty string. For
        /// example, {"Status","1"} fills Status on a new record but keeps a stored value on an
        /// existing one. A stored NULL reads as "" and is therefore also replaced.
        /// </summary>
        public List<string[]>                       input_ColumnsDefaultValues=new List<string[]>();
        /// <summary>
        /// Pairs of column name and template string. For each match, element 1 is handed to
        /// clsMisc.SetCellTemplate together with the Value cell of that row.
        /// </summary>
        public List<string[]>                       input_ColumnsTemplates  = new List<string[]>();
        /// <summary>
        /// Pairs of column name and display text, read by LoadGrid to fill the Text column. If
        /// several entries match a column, the last one wins. An empty text falls back to the
        /// column name.
        /// </summary>
        public List<string[]>                       input_ColumnsTexts      = new List<string[]>();

        /// <summary>
        /// Each item whose return_CellName, with brackets removed, equals a row's Name has its
        /// return_ValueList attached to that row's Value cell.
        /// </summary>
        public collections.ValueListCollection      input_ColumnsValueLists;


        //To outside
        public string                               return_LoadTime;


        //Private only in this class
        private string                              private_Column_Text         = "Text";
        /// <summary>
        /// Names of the six columns of the attribute table. They must match the aliases returned by
        /// the query in LoadGrid, because rows are read from that result by these names.
        /// </summary>
        private string                              private_Column_Value        = "Value";
        private string                              private_Column_Name         = "Name";
        private string                              private_Column_DataType     = "DataType";
        private string                              private_Column_Size         = "Size";
        /// <summary>
        /// Holds 1 for a nullable database column and 0 for a NOT NULL one. "0" is what marks a
        /// field as mandatory throughout the class.
        /// </summary>
        private string                              private_Column_IsNullable   = "IsNullable";

        /// <summary>
        /// Filled only when input_ID is not 0: the stored record returned by SELECT *. LoadGrid
        /// reads row 0 of the view on the next line to fill current values.
        /// </summary>
        private DataTable                           private_DataTableSource;
        private DataView                            private_DataViewSource;
        /// <summary>
        /// One row per column of the database table, in column order. This is the object bound as
        /// DataSource, and CheckMandatorys and GetValue cast DataSource back to DataTable.
        /// </summary>
        private DataTable                           private_DataTable;
        private DataView                            private_DataView;

        /// <summary>
        /// Database, schema and table addressed by every query here. Brackets are stripped and then
        /// re-added, so "dbo" and "[dbo]" produce the same SQL.
        /// </summary>
        public string                               input_Database          = "";
        public string                               input_Schema            = "";
        public string                               input_Table             = "";

        //for UltraControlContainerEditor, to put ctlMaskedInput.cs into grid
        private languages.foundation.clsLanguages   private_clsLanguages    = new languages.foundation.clsLanguages();
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
        /// <summary>
        /// GetLayout receives a layout key, the colour currently in place as a fallback, and the
        /// layout namespace; the result is cast to Color.
        /// </summary>
        private bradavel.layout.windows.clsLayout   private_clsLayout       = new bradavel.layout.windows.clsLayout();
        UltraControlContainerEditor private_UltraControlContainerEditor  = new UltraControlContainerEditor();
        /// <summary>
        /// Set just before an encrypted password is written back into a cell. The next
        /// AfterCellUpdate on a text-editor cell, raised by that write, sees the flag, clears it
        /// and returns, so the ciphertext is not encrypted a second time.
        /// </summary>
        private bool private_AfterCellUpdatePasswordEncrypted = false;


        #endregion


        #region EVENTHANDLERS


        protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
        {
            base.OnPaint(pe);
        }


        /// <summary>
        /// Runs when the data source is bound. It fixes the grid's behaviour and leaves only the
        /// Text and Value columns visible.
        /// </summary>
        void ctlGridAttributes_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            //Parameters
            base.DisplayLayout.Override.AllowAddNew      = AllowAddNew.No;
            // Hiding the add-new box together with AllowAddNew.No means the user cannot create
            // rows, so the row set stays equal to the table's columns. Deleting rows remains
            // allowed.
            base.DisplayLayout.AddNewBox.Hidden          = true;
            base.DisplayLayout.Override.AllowDelete      = Infragistics.Win.DefaultableBoolean.True;
            base.DisplayLayout.Override.AllowUpdate      = Infragistics.Win.DefaultableBoolean.True;
            base.DisplayLayout.Override.RowSizing        = RowSizing.Free;
            base.DisplayLayout.Override.RowSelectors     = Infragistics.Win.DefaultableBoolean.False;

            //Hide not needed columns
            base.DisplayLayout.Bands[0].Columns[private_Column_Name.Replace("[", "").Replace("]", "")].Hidden        = true;
            base.DisplayLayout.Bands[0].Columns[private_Column_DataType.Replace("[", "").Replace("]", "")].Hidden    = true;
            base.DisplayLayout.Bands[0].Columns[private_Column_Size.Replace("[", "").Replace("]", "")].Hidden        = true;
            base.DisplayLayout.Bands[0].Columns[private_Column_IsNullable.Replace("[", "").Replace("]", "")].Hidden = true;

            //Initial Resize of Second Column Widths
            ctlGridAttributes_Resize(null, null);
        }

        /// <summary>
        /// Styles each attribute row and applies the caller's hidden list, default values,
        /// templates, value lists and the long-text editor.
        /// </summary>
        void ctlGridAttributes_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // The body runs only on a row's first initialization, not when the grid re-initializes
            // it, so defaults are written once per row. AfterRowUpdate restores the Text cell
            // styling on its own.
            if (!e.ReInitialize)
            {
                if (!e.Row.IsAddRow)
                {

                    // 0 means the base grid sets no row height, and the default height is kept.
                    if (base.input_RowHeight != 0)
                    {
                        e.Row.Height = base.input_RowHeight;
                    }

                    // The Text cell is disabled while it is being styled and ends as NoEdit with
                    // TabStop off (see below). Painted in the grid's background colour, it reads
                    // like a label: visible, not editable and not reached by Tab.
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Activation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BackColor        = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BackColor2       = base.DisplayLayout.Appearance.BackColor;
                    // The fore colour comes from the layout key, with the cell's current colour as
                    // the fallback. The active and selected appearances below use the same key.
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.ForeColor        = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.ForeColor", e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.ForeColor, _Variables.static_LayoutNamespace); //Apply color from grid-design to combo-editor
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BorderColor     = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BorderColor2    = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor       = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor2      = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.ForeColor       = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.ForeColor", e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.ForeColor, _Variables.static_LayoutNamespace); //Apply color from grid-design to combo-editor
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor    = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor2   = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor     = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor2    = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.ForeColor     = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.ForeColor", e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.ForeColor, _Variables.static_LayoutNamespace); ; //Apply color from grid-design to combo-editor
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor   = base.DisplayLayout.Appearance.BackColor;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor2  = base.DisplayLayout.Appearance.BackColor;
                    // Overrides the Disabled activation set at the start of this block. NoEdit is
                    // the activation the Text cell keeps.
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Activation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
                    e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].TabStop = Infragistics.Win.DefaultableBoolean.False;


                    //Set Mandatory BorderColor
                    if (e.Row.Cells[private_Column_IsNullable.Replace("[", "").Replace("]", "")].Value.ToString() == "0")
                    {
                        // Mandatory rows, whose database column is NOT NULL, get the layout's
                        // IsNotNullable border colour in all three appearances. These are the
                        // fields that CheckMandatorys and Save report when they are empty.
                        e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BorderColor       = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.IsNotNullable.BorderColor", e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BorderColor, _Variables.static_LayoutNamespace);
                        e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.IsNotNullable.BorderColor", e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor, _Variables.static_LayoutNamespace);
                        e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.IsNotNullable.BorderColor", e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor, _Variables.static_LayoutNamespace);
                    }


                    //Hide columns from list
                    if (input_ColumnsHidden != null)
                    {
                        // The match is against the display text in the Text cell, not the column
                        // name. Every matching entry sets Hidden, and duplicates in the list do no
                        // harm.
                        foreach(string _ColumnHidden in input_ColumnsHidden)
                        {
                            if (e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Value.ToString() == _ColumnHidden)
                            {
                                e.Row.Hidden = true;
                            }
                        }
                    }


                    //Set default values
                    if (input_ColumnsDefaultValues != null)
                    {
                        // On a new record (input_ID is 0) every Value starts empty, so each listed
                        // default applies. On an existing record a default only replaces empty or
                        // NULL values. Each entry needs at least two elements.
                        foreach (string[] _ColumnDefaultValue in input_ColumnsDefaultValues)
                        {
                            if (e.Row.Cells[private_Column_Name.Replace("[", "").Replace("]", "")].Value.ToString() == _ColumnDefaultValue[0])
                            {
                                if (e.Row.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].Value.ToString() == "")
                                {
                                    // The Value cell is bound to private_DataTable, so a default
                                    // written here is what CheckMandatorys, GetValue and Save
                                    // later read.
                                    e.Row.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].Value = _ColumnDefaultValue[1];
                                }
                            }
                        }
                    }


                    //Set templates for columns
                    if (input_ColumnsTemplates != null)
                    {
                        // A new clsMisc is created for each match. If two entries name the same
                        // column, both templates are applied in list order.
                        foreach (string[] _ColumnTemplate in input_ColumnsTemplates)
                        {
                            if (e.Row.Cells[private_Column_Name.Replace("[", "").Replace("]", "")].Value.ToString() == _ColumnTemplate[0])
                            {
                                new bradavel.windows.controls.grids.misc.clsMisc().SetCellTemplate(e.Row.Cells[private_Column_Value.Replace("[", "").Replace("]", "")], _ColumnTemplate[1]);
                            }
                        }
                    }


                    //Set valuelists for columns
                    if (input_ColumnsValueLists != null)
                    {

                        if (input_ColumnsValueLists != null)
                        {
                            // The loop does not stop at a match. If several items name the same
                            // column, the last one's value list stays on the cell.
                            foreach (bradavel.windows.controls.grids.collections.ValueListCollectionItem _ValueList in input_ColumnsValueLists)
                            {
                                if (e.Row.Cells[private_Column_Name.Replace("[", "").Replace("]", "")].Value.ToString() == _ValueList.return_CellName.Replace("[", "").Replace("]", ""))
                                {
                                    e.Row.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].ValueList   = _ValueList.return_ValueList;
                                }

                            }
                        }
                    }


                    //Change column style to multiline
                    if (e.Row.Cells[private_Column_DataType.Replace("[", "").Replace("]", "")].Value.ToString()     == "varchar" &&
                        e.Row.Cells[private_Column_Size.Replace("[", "").Replace("]", "")].Value.ToString()         == "-1")
                    {
                        // In sys.columns a max_length of -1 on varchar means varchar(max). Such
                        // cells get an edit button that raises ClickCellButton, which opens the
                        // multi-line text editor, and the row is made 100 high, replacing
                        // input_RowHeight for this row.
                        e.Row.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].Style                   = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton;
                        e.Row.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].Row.Height              = 100;
                        e.Row.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].Column.CellMultiLine    = Infragistics.Win.DefaultableBoolean.True; //takes no effect

                    }

                }
            }
        }

        void ctlGridAttributes_BeforeCellActivate(object sender, CancelableCellEventArgs e)
        {
        }

        /// <summary>
        /// Runs after a row's edits are committed and repeats the Text cell styling from
        /// InitializeRow. Unlike InitializeRow, the fore colour fallback here is the grid's own
        /// fore colour rather than the cell's current colour.
        /// </summary>
        void ctlGridAttributes_AfterRowUpdate(object sender, RowEventArgs e)
        {

            if (!e.Row.IsAddRow)
            {

                //Reapply settings from ctlGridAttributes_InitializeRow
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Activation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BackColor = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BackColor2 = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.ForeColor", base.DisplayLayout.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BorderColor = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Appearance.BorderColor2 = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor   = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BackColor2  = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.ForeColor   = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.ForeColor", base.DisplayLayout.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].ActiveAppearance.BorderColor2 = base.DisplayLayout.Appearance.BackColor;

                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BackColor2 = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.ForeColor", base.DisplayLayout.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].SelectedAppearance.BorderColor2 = base.DisplayLayout.Appearance.BackColor;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].Activation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
                e.Row.Cells[private_Column_Text.Replace("[", "").Replace("]", "")].TabStop = Infragistics.Win.DefaultableBoolean.False;
                
            }
            
        }

        /// <summary>
        /// Post-processes a committed cell value based on the cell's editor component. Cells
        /// without an EditorComponent pass through untouched.
        /// </summary>
        void ctlGridAttributes_AfterCellUpdate(object sender, CellEventArgs e)
        {
            if (e.Cell.EditorComponent != null)
            {

                //Correct hhmm / hhmmss to hh:mm:ss
                if (e.Cell.EditorComponent.GetType().FullName == "Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit")
                {
                    // Only the exact mask "hh:mm:ss" is handled.
                    if (((UltraMaskedEdit)e.Cell.EditorComponent).InputMask == "hh:mm:ss")
                    {
                        // Digits typed without separators are reformatted. For example, "0930"
                        // becomes "09:30" and "093015" becomes "09:30:15". Any other length is
                        // left as it is. The reformatted value is 5 or 8 characters long, so the
                        // update raised by writing it falls through both branches.
                        if (e.Cell.Value.ToString().Length == 4)
                        {
                            e.Cell.Value = e.Cell.Value.ToString().Substring(0, 2) + ":" + e.Cell.Value.ToString().Substring(2, 2);
                        }
                        else if (e.Cell.Value.ToString().Length == 6)
                        {
                            e.Cell.Value = e.Cell.Value.ToString().Substring(0, 2) + ":" + e.Cell.Value.ToString().Substring(2, 2) + ":" + e.Cell.Value.ToString().Substring(4, 2);
                        }
                    }
                }



                //Auto Encrypt Passwords
                if (e.Cell.EditorComponent.GetType().FullName == "Infragistics.Win.UltraWinEditors.UltraTextEditor")
                {
                    // This is the update raised by the encryption write-back below. Returning here
                    // keeps the stored ciphertext as written.
                    if (private_AfterCellUpdatePasswordEncrypted == true)
                    {
                        private_AfterCellUpdatePasswordEncrypted = false;
                        return;
                    }

                    // Only text editors whose PasswordChar equals the shared static_PasswordChar
                    // are encrypted, using clsSecurity.EncryptString and the global password. The
                    // flag is set before the assignment because the assignment itself triggers
                    // this handler again.
                    if (((UltraTextEditor)e.Cell.EditorComponent).PasswordChar == _Variables.static_PasswordChar)
                    {
                        private_AfterCellUpdatePasswordEncrypted = true;
                        e.Cell.Value = new bradavel.foundation.security.clsSecurity().EncryptString(e.Cell.Value.ToString(), bradavel.foundation._Variables.static_GlobalPassword);
                    }
                }
                
            }
        }

        void ctlGridAttributes_AfterRowsDeleted(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Splits the grid width as one third for Text and two thirds for Value, after subtracting
        /// 10 for the scrollbar. With integer division, a width of 610 gives i = 600, Text 200 and
        /// Value 400. A width of 315 gives i = 305, Text 101 and Value 202. InitializeLayout calls
        /// this method with null arguments, which are never read.
        /// </summary>
        void ctlGridAttributes_Resize(object sender, EventArgs e)
        {
            // Resize can fire before anything is bound. At that point band 0 has no columns, and
            // looking them up by name would fail.
            if (base.DisplayLayout.Bands[0].Columns.Count != 0)
            {
                int i = this.Width - 10; //Minus scrollbar width
                base.DisplayLayout.Bands[0].Columns[private_Column_Text.Replace("[", "").Replace("]", "")].Width = i/3*1;
                base.DisplayLayout.Bands[0].Columns[private_Column_Value.Replace("[", "").Replace("]", "")].Width = i/3*2;
            }
        }

        /// <summary>
        /// Raised by the edit button that InitializeRow puts on varchar(max) cells. It shows the
        /// cell text in frmTextEditor and writes the result back on OK.
        /// </summary>
        void ctlGridAttributes_ClickCellButton(object sender, CellEventArgs e)
        {
            //Open generic text editor
            bradavel.windows.forms.frmTextEditor frmTextEditor = new windows.forms.frmTextEditor();
            // The title is built from the "global.Enter" and "global.Value" language texts.
            // "Enter" and "Value" are the fallbacks.
            frmTextEditor.Text                  = private_clsLanguages.GetText("global.Enter", bradavel.foundation._Variables.static_LanguageNamespace, "Enter") + " " + private_clsLanguages.GetText("global.Value"   , bradavel.foundation._Variables.static_LanguageNamespace, "Value");
            frmTextEditor.input_Text            = e.Cell.Value.ToString();
            frmTextEditor.input_DoCenterForm    = true;
            frmTextEditor.input_RegistryFormResize = true;
            // Picks the editor's parent form. An explicit input_Parent wins. Otherwise up to three
            // levels of this control's parents are checked, and the first one whose
            // GetFormBaseType result is Form is used. An MDI child is replaced by its MdiParent.
            // If none qualifies, input_Parent on the editor stays unset.
            if (input_Parent != null)
            {
                if (input_Parent.IsMdiChild == true)
                {
                    frmTextEditor.input_Parent = input_Parent.MdiParent;
                }
                else
                {
                    frmTextEditor.input_Parent = input_Parent;
                }
            }
            else
            {
                if (this.Parent != null)
                {
                    // The type check decides whether this parent may be cast to Form. If it fails,
                    // the search moves one level further up.
                    if (new windows.types.clsTypes().GetFormBaseType(this.Parent.GetType()) == typeof(Form))
                    {
                        if (((Form)this.Parent).IsMdiChild == true)
                        {
                            frmTextEditor.input_Parent = ((Form)this.Parent).MdiParent;
                        }
                        else
                        {
                            frmTextEditor.input_Parent = (Form)this.Parent;
                        }
                    }
                    else
                    {
                        if (this.Parent.Parent != null)
                        {
                            if (new windows.types.clsTypes().GetFormBaseType(this.Parent.Parent.GetType()) == typeof(Form))
                            {
                                if (((Form)this.Parent.Parent).IsMdiChild == true)
                                {
                                    frmTextEditor.input_Parent = ((Form)this.Parent.Parent).MdiParent;
                                }
                                else
                                {
                                    frmTextEditor.input_Parent = (Form)this.Parent.Parent;
                                }
                            }
                            else
                            {
                                if (this.Parent.Parent.Parent != null)
                                {
                                    if (new windows.types.clsTypes().GetFormBaseType(this.Parent.Parent.Parent.GetType()) == typeof(Form))
                                    {
                                        if (((Form)this.Parent.Parent.Parent).IsMdiChild == true)
                                        {
                                            frmTextEditor.input_Parent = ((Form)this.Parent.Parent.Parent).MdiParent;
                                        }
                                        else
                                        {
                                            frmTextEditor.input_Parent = (Form)this.Parent.Parent.Parent;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }


            // Cancel leaves the cell unchanged. On OK, the assignment raises AfterCellUpdate like
            // any other edit.
            if (frmTextEditor.ShowDialog() == DialogResult.OK)
            {                
                e.Cell.Value = frmTextEditor.return_Text;
            }

        }


        #endregion


        #region METHODS


        /// <summary>
        /// Returns false when nothing is bound or when any row has an empty Value, IsNullable 0 and
        /// a Name not in input_ColumnsHidden. Otherwise it returns true. It stops at the first such
        /// row, so at most one message is shown. Unlike Save, it does not name the missing fields.
        /// </summary>
        public bool CheckMandatorys(bool _WithMessage)
        {
            if (base.DataSource == null)
            {
                return false;
            }


            foreach (DataRow _Row in ((DataTable)base.DataSource).Rows)
            {
                if (_Row[private_Column_Value.Replace("[", "").Replace("]", "")].ToString()          == ""  && 
                    _Row[private_Column_IsNullable.Replace("[", "").Replace("]", "")].ToString()     == "0" &&
                    !input_ColumnsHidden.Contains(_Row[private_Column_Name.Replace("[", "").Replace("]", "")].ToString()))
                {
                    // With _WithMessage false, the check is silent, and the caller only gets the
                    // boolean.
                    if (_WithMessage == true)
                    {
                        System.Windows.Forms.MessageBox.Show(private_clsLanguages.GetText("ctlGridDetails.IsMandatory.Value.Empty", bradavel.foundation._Variables.static_LanguageNamespace, "Please fill all mandatory fields (red border)"), bradavel.foundation._Variables.static_Name);
                    }

                    return false;
                    
                } 
            }
            
    
            return true;
        }

        /// <summary>
        /// Entry point after the input_* fields have been set. Initialize reads the stored record
        /// and creates the empty attribute table. LoadGrid fills that table and binds it, which
        /// also runs the layout and row handlers. Either step returning false raises an exception
        /// with a localized message.
        /// </summary>
        public void Load()
        {
            #region INITIALIZE

            if (!Initialize())
            {
                throw new Exception(this.Name + " " + private_clsLanguages.GetText("ctlGrid.Load.FailedToInitialize", bradavel.foundation._Variables.static_LanguageNamespace, "failed to initialize") + " !");
            }


            if (!LoadGrid())
            {
                throw new Exception(this.Name + " " + private_clsLanguages.GetText("ctlGrid.Load.FailedToLoad", bradavel.foundation._Variables.static_LanguageNamespace, "failed to load") + " !");
            }

            // Select first visible row
            if (base.Rows.Count != 0)
            {
                // Focuses the grid and puts the first row that is not hidden into edit mode, so
                // the user can start typing immediately.
                base.Select();
                this.Focus();
                foreach (UltraGridRow _GridRow in base.Rows)
                {
                    if (!_GridRow.Hidden)
                    {
                        // Index 1 is the Value column, because Initialize creates the columns in
                        // the order Text, Value, Name, DataType, Size, IsNullable.
                        _GridRow.Cells[1].Selected = true;
                        _GridRow.Cells[1].Activate();
                        base.PerformAction(UltraGridAction.EnterEditMode);
                        break;
                    }
                }
            }
            

            #endregion  INITIALIZE            
            
        }

        /// <summary>
        /// Checks mandatory fields, builds a single INSERT ... SELECT statement (input_ID 0) or
        /// UPDATE ... SET statement (otherwise), and runs it through input_clsData.ExecuteQuery. It
        /// returns false only when mandatory fields are missing.
        /// </summary>
        public bool Save()
        {


            string strQuery = "";


            //Check if mandatory fields are used
            string strMandatoryFields = "";
            // Collects every empty mandatory field that is not in input_ColumnsHidden. The names
            // are joined with commas, for example "Name,City,", and the trailing comma is dropped
            // in the message.
            foreach (UltraGridRow _GridRow  in this.Rows)
            {
                if (_GridRow.Cells[private_Column_IsNullable].Value.ToString().Replace("[", "").Replace("]", "")    == "0" &&
                    _GridRow.Cells[private_Column_Value].Value.ToString()       == ""  &&
                    !input_ColumnsHidden.Contains(_GridRow.Cells[private_Column_Name.Replace("[", "").Replace("]", "")].Value.ToString()    ))
                {
                    strMandatoryFields = strMandatoryFields + _GridRow.Cells[private_Column_Name].Value.ToString() + ",";
                }
            }
            
            if (strMandatoryFields != "")
            {
                // Unlike CheckMandatorys, which stops at the first row, this lists all missing
                // fields in a single message.
                System.Windows.Forms.MessageBox.Show(private_clsLanguages.GetText("ctlGridAttributesOnline.FillAllNeccessaryAttributes", bradavel.foundation._Variables.static_LanguageNamespace, "Please fill all neccessary attributes") + " : " + strMandatoryFields.Substring(0, strMandatoryFields.Length -1), bradavel.foundation._Variables.static_Name);
                return false;
            }



            //START SAVE
            if (input_ID == 0)     
            {
                //INSERT
                strQuery = "INSERT INTO [" + input_Database .Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] (";
                // The column list holds every row except the key column and rows with an empty
                // Value. The hidden state is not checked here, so a hidden row with a default
                // value is inserted too.
                foreach (UltraGridRow _GridRow  in base.Rows)
                {
                    if (_GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "")     != input_Attribute_ID.Replace("[", "").Replace("]", "") &&
                        _GridRow.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].Value.ToString()     != "")
                    {
                        strQuery = strQuery + "[" + _GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "") + "],";
                    }
                }
                // Drops the last comma and closes the list. For example, "INSERT INTO
                // [db].[dbo].[T] ([Name],[City]) " is followed by a new line.
                strQuery = strQuery.Substring(0, strQuery.Length - 1) + ") " + System.Environment.NewLine;
            }
            else
            {
                //UPDATE
                strQuery = "UPDATE [" + input_Database .Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] " + System.Environment.NewLine;                
            }
            // Second pass over the rows. For inserts, it applies the same filter as the column
            // list, so values line up one-to-one with the listed columns and in the same order.
            foreach (UltraGridRow _GridRow in base.Rows)
            {
                if (input_ID == 0) //insert
                {
                    if (_GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "")     != input_Attribute_ID.Replace("[", "").Replace("]", "") &&
                        _GridRow.Cells[private_Column_Value.Replace("[", "").Replace("]", "")].Value.ToString()    != "")
                    {
                        // The first value fragment opens the SELECT, and later ones are appended
                        // to its list. Every fragment ends with ", " and a new line, which is
                        // trimmed after the loop.
                        if (strQuery.Contains("SELECT "))
                        {
                            if (_GridRow.Cells[private_Column_Value].Value.ToString() == "")
                            {
                                //NULL
                                strQuery = strQuery + " null, " + System.Environment.NewLine;
                            }
                            else
                            {
                                // varchar and char values become '...' literals. Every other type,
                                // including nvarchar, numbers and dates, becomes an N'...' literal
                                // that the server converts to the column type. Single quotes are
                                // doubled in both cases, so "O'Neil" is sent as 'O''Neil'.
                                if (_GridRow.Cells[private_Column_DataType].Value.ToString() == "varchar" ||
                                    _GridRow.Cells[private_Column_DataType].Value.ToString() == "char"   )
                                {
                                    strQuery = strQuery + " '" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                                else
                                {
                                    strQuery = strQuery + " N'" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                            }
                        }
                        else
                        {
                            if (_GridRow.Cells[private_Column_Value].Value.ToString() == "")
                            {
                                //NULL
                                strQuery = strQuery + "SELECT null, " + System.Environment.NewLine;
                            }
                            else
                            {
                                if (_GridRow.Cells[private_Column_DataType].Value.ToString() == "varchar" ||
                                    _GridRow.Cells[private_Column_DataType].Value.ToString() == "char"   )
                                {
                                    strQuery = strQuery + "SELECT '" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                                else
                                {
                                    strQuery = strQuery + "SELECT N'" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                            }
                        }
                    }
                }
                else   //update
                {
                    // Hidden rows are left out of the UPDATE, so their columns keep their stored
                    // values. Every visible row is written, and an empty Value becomes null.
                    if (!_GridRow.Hidden)
                    {
                        // The first assignment carries the SET keyword and later ones follow it.
                        // For example: UPDATE [db].[dbo].[T] SET [Name] = N'Ann', [City] = null
                        // WHERE [ID] = 7.
                        if (strQuery.Contains("SET "))
                        {
                            if (_GridRow.Cells[private_Column_Value].Value.ToString() == "")
                            {
                                //NULL
                                strQuery = strQuery + "[" + _GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "") + "] = null, " + System.Environment.NewLine;
                            }
                            else
                            {
                                if (_GridRow.Cells[private_Column_DataType].Value.ToString() == "varchar" ||
                                    _GridRow.Cells[private_Column_DataType].Value.ToString() == "char"   )
                                {
                                    strQuery = strQuery + "[" + _GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "") + "] = '" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                                else
                                {
                                    strQuery = strQuery + "[" + _GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "") + "] = N'" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                            }
                        }
                        else
                        {
                            if (_GridRow.Cells[private_Column_Value].Value.ToString() == "")
                            {
                                //NULL
                                strQuery = strQuery + "SET [" + _GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "") + "] = null, " + System.Environment.NewLine;
                            }
                            else
                            {
                                if (_GridRow.Cells[private_Column_DataType].Value.ToString() == "varchar" ||
                                    _GridRow.Cells[private_Column_DataType].Value.ToString() == "char"   )
                                {
                                    strQuery = strQuery + "SET [" + _GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "") + "] = '" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                                else
                                {
                                    strQuery = strQuery + "SET [" + _GridRow.Cells[private_Column_Name].Value.ToString().Replace("[", "").Replace("]", "") + "] = N'" + _GridRow.Cells[private_Column_Value].Value.ToString().Replace("'", "''") + "', " + System.Environment.NewLine;
                                }
                            }
                        }
                    }
                }

            }
            // Every fragment ends with ", " plus NewLine. This removes the last separator.
            strQuery = strQuery.Substring(0, strQuery.Length - (2 + System.Environment.NewLine.Length)) + System.Environment.NewLine;
            // Only the UPDATE gets a WHERE clause. input_ID is an int, so it is written as a bare
            // number.
            if (input_ID != 0)
            {
                strQuery = strQuery + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] = " + input_ID + "";
            }



            // How the statement is executed and how errors are reported is left to clsData. Save
            // returns true once the call comes back.
            input_clsData.ExecuteQuery(strQuery);

            return true;
        }

        /// <summary>
        /// Looks up an attribute by column name in the bound table, with brackets removed from the
        /// argument. It returns the Value as a string, which is "" for an empty value, or null when
        /// no column has that name.
        /// </summary>
        public new object GetValue(string _AttributeName)
        {
            foreach (DataRow _Row in ((DataTable)base.DataSource).Rows)
            {
                if (_Row[private_Column_Name.Replace("[", "").Replace("]", "")].ToString() == _AttributeName.Replace("[", "").Replace("]", ""))
                {
                    return _Row[private_Column_Value.Replace("[", "").Replace("]", "")].ToString();
                }
            }
            return null;
        }

        //--->Private only in this class

        private bool Initialize()
        {
            // For an existing record, reads the full row whose key column equals input_ID.
            // LoadGrid later reads row 0 of this result, so the id must match a stored row.
            if (input_ID != 0)
            {
                //Get current values
                string strQuery = "";
                strQuery = " SELECT * "                                                       + System.Environment.NewLine;
                strQuery = strQuery + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].[" + input_Schema.Replace("[", "").Replace("]", "") + "].[" + input_Table.Replace("[", "").Replace("]", "") + "] " + System.Environment.NewLine;
                strQuery = strQuery + "WHERE [" + input_Attribute_ID.Replace("[", "").Replace("]", "") + "] = " + input_ID + " ";
                private_DataTableSource = input_clsData.GetDataTable(strQuery, input_Table.Replace("[", "").Replace("]", ""), input_Schema.Replace("[", "").Replace("]", ""));
                private_DataViewSource = new DataView(private_DataTableSource);
            }

            // A fresh table is created on every call, so calling Load again replaces the rows
            // instead of adding to them.
            private_DataTable = new System.Data.DataTable();
            private_DataTable.Columns.Add(private_Column_Text      , typeof(System.String));
            private_DataTable.Columns.Add(private_Column_Value     , typeof(System.String));
            private_DataTable.Columns.Add(private_Column_Name      , typeof(System.String));
            private_DataTable.Columns.Add(private_Column_DataType  , typeof(System.String));
            private_DataTable.Columns.Add(private_Column_Size      , typeof(System.Int32));
            private_DataTable.Columns.Add(private_Column_IsNullable, typeof(System.Int32));

            return true;
                
        }

        /// <summary>
        /// Builds one attribute row per column of input_Table from the SQL Server catalog views of
        /// input_Database. It fills in display texts and, for an existing record, current values,
        /// and then binds the result to the grid.
        /// </summary>
        private bool LoadGrid()
        {
            string strQuery = "";
            string strText = "";

            //IsNullable
            //Get column data         
            strQuery = " SELECT c.[name]        AS [Text], " + System.Environment.NewLine;
            strQuery = strQuery + "       ''              AS [Value], " + System.Environment.NewLine;
            strQuery = strQuery + "       c.[name]        AS [Name], " + System.Environment.NewLine;
            strQuery = strQuery + "       ty.[name]       AS [DataType], " + System.Environment.NewLine;
            strQuery = strQuery + "       c.[max_length]  AS [Size], " + System.Environment.NewLine;
            strQuery = strQuery + "       c.[is_nullable] AS [IsNullable] " + System.Environment.NewLine;
            strQuery = strQuery + "FROM [" + input_Database.Replace("[", "").Replace("]", "") + "].sys.tables t " + System.Environment.NewLine;
            strQuery = strQuery + "INNER JOIN [" + input_Database.Replace("[", "").Replace("]", "") + "].sys.schemas s " + System.Environment.NewLine;
            strQuery = strQuery + "ON t.[schema_id] = s.[schema_id] " + System.Environment.NewLine;
            strQuery = strQuery + "INNER JOIN [" + input_Database.Replace("[", "").Replace("]", "") + "].sys.columns c " + System.Environment.NewLine;
            strQuery = strQuery + "ON t.[object_id] = c.[object_id] " + System.Environment.NewLine;
            strQuery = strQuery + "INNER JOIN [" + input_Database.Replace("[", "").Replace("]", "") + "].sys.types ty " + System.Environment.NewLine;
            // Restricts sys.types to rows whose system and user type ids coincide, so each column
            // joins exactly one row carrying its built-in type name. This is the name that Save
            // and InitializeRow compare with "varchar" and "char".
            strQuery = strQuery + "ON c.[system_type_id] = ty.[system_type_id] AND ty.[system_type_id] = ty.[user_type_id] " + System.Environment.NewLine;
            // Quotes are doubled because the table and schema names are embedded as string
            // literals, not as bracketed identifiers.
            strQuery = strQuery + "WHERE t.[name] = '" + input_Table.Replace("[", "").Replace("]", "").Replace("'", "''") + "' " + System.Environment.NewLine;
            strQuery = strQuery + "AND   s.[name] = '" + input_Schema.Replace("[", "").Replace("]", "").Replace("'", "''") + "' " + System.Environment.NewLine;
            // Ordering by column_id keeps the rows in the table's own column order.
            strQuery = strQuery + "ORDER BY c.[column_id] " + System.Environment.NewLine;

            private_DataView = new DataView(input_clsData.GetDataTable(strQuery));
            foreach (DataRowView _DataRowView in private_DataView)
            {
                strText = "";
                // The last entry matching the column name decides the display text. With no match,
                // the Text is the column name itself.
                if (input_ColumnsTexts.Count != 0)
                {
                    foreach (string[] _Text in input_ColumnsTexts)
                    {
                        if (_Text[0] == _DataRowView[private_Column_Name].ToString())
                        {
                            strText = _Text[ 1];
                        }
                    }
                }
                if (strText == "")
                {
                    strText = _DataRowView[private_Column_Name].ToString();
                }
                // max_length is in bytes, so an nvarchar(50) column shows 100, and varchar(max)
                // shows -1. is_nullable arrives as a boolean, turns into "True" or "False", and is
                // converted to 1 or 0.
                private_DataTable.Rows.Add(new object[] { strText,
                                                          _DataRowView[private_Column_Value].ToString(), 
                                                          _DataRowView[private_Column_Name].ToString(), 
                                                          _DataRowView[private_Column_DataType].ToString(),
                                                          Convert.ToInt32(_DataRowView[private_Column_Size].ToString()),
                                                          Convert.ToInt32(Convert.ToBoolean(_DataRowView[private_Column_IsNullable].ToString()))   });
            }


            //Get current values
            if (input_ID != 0)
            {
                // Copies each attribute's stored value from the record read in Initialize, matched
                // by column name. NULL values turn into "".
                foreach (System.Data.DataRow _DataRow in private_DataTable.Rows)
                {
                    _DataRow[private_Column_Value] = private_DataViewSource[0][_DataRow[private_Column_Name].ToString()].ToString();
                }
            }

            
            //Databinding
            if (private_DataTable != null)
            {
                // Binding raises InitializeLayout and then InitializeRow for each row. Defaults,
                // templates and value lists are applied only after the stored values are in place,
                // which is why a default never overwrites a loaded value.
                base.DataSource = private_DataTable;
            }

            return true;
        }

        #endregion


    }

}
