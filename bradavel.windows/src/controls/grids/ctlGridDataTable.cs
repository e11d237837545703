/*
 * Shows a DataTable in a grid, optionally narrowed by a row filter; on later loads it either
 * rebinds or merges the new rows into the table already bound. Callers set the input_ fields and
 * then call Load. Load runs Initialize, which hides context menu entries, and then LoadGrid, which
 * binds or merges. The InitializeLayout handler applies column visibility and the add, delete and
 * update permissions whenever the grid lays out its bands, and it is what sets
 * private_IsInitialized. GetMergeTarget finds the table behind the current DataSource, and the
 * Refresh menu item added in the constructor calls Load again.
 */
using System;
using System.Data;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using bradavel.languages.foundation;
using bradavel.resources;
using bradavel.windows.controls.grids.foundation;
using _Variables = bradavel.windows._Variables;

namespace bradavel.windows.controls.grids
{
    /// <summary>
    /// Grid from a DataTable
    /// </summary>
    public class ctlGridDataTable : ctlGrid
    {
        /// <summary>
        /// in : DataTable
        /// </summary>
        public DataTable input_DataTable = null;

        /// <summary>
        /// out : LoadTime
        /// </summary>
        public string return_LoadTime = null;

        /// <summary>
        /// custom toolstripmenuitem
        /// </summary>
        public System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Refresh;

        /// <summary>
        /// in : IDColumn
        /// </summary>
        public int input_IDColumn = 0;

        /// <summary>
        /// in : IDColumnName
        /// </summary>
        public string input_IDColumnName = "ID";

        /// <summary>
        /// in : IDColumnHidden (True, False)
        /// </summary>
        public bool input_IDColumnHidden = true;

        /// <summary>
        /// in : ORDERColumn
        /// </summary>
        public string input_ORDERColumn = "";

        /// <summary>
        /// in : ORDERColumnHidden (True, False)
        /// </summary>
        public bool input_ORDERColumnHidden = true;

        /// <summary>
        /// in : WHERE
        /// </summary>
        public string input_WHERE = "";

        /// <summary>
        /// in : AllowAddNew (True, False)
        /// </summary>
        public bool input_AllowAddNew = false;

        /// <summary>
        /// in : AllowDelete (True, False)
        /// </summary>
        public bool input_AllowDelete = false;

        /// <summary>
        /// in : AllowUpdate (True, False)
        /// </summary>
        public bool input_AllowUpdate = false;

        /// <summary>
        /// in : AddNewType (BOX, TOP, BOTTOM)
        /// </summary>
        public string input_AddNewType = "TOP";

        /// <summary>
        /// in : LoadOnDemand (True, False)
        /// </summary>
        public bool input_LoadOnDemand = true;

        /// <summary>
        /// in : WithDataMerge (True, False)
        /// </summary>
        public bool input_WithDataMerge = true;

        /// <summary>
        /// When true, Load runs Initialize on every call, even after a layout pass has set
        /// private_IsInitialized.
        /// </summary>
        public bool input_OverrideDoInitialize = false;

        /// <summary>
        /// Only the InitializeLayout handler sets this, not Initialize, so Initialize runs on each
        /// Load until the grid has laid out its bands at least once.
        /// </summary>
        private bool private_IsInitialized = false;
        /// <summary>
        /// Supplies localized texts for the Refresh item and for Load's exception messages; each
        /// GetText call passes a key, the language namespace and a fallback text.
        /// </summary>
        private clsLanguages private_clsLanguages = new clsLanguages();

        #region "Form"

        public ctlGridDataTable()
        {
            // Removing a handler before adding it keeps each handler attached only once; removing
            // a handler that was never attached does nothing.
            this.InitializeLayout -= new InitializeLayoutEventHandler(ctlGridDataTable_InitializeLayout);
            this.InitializeLayout += new InitializeLayoutEventHandler(ctlGridDataTable_InitializeLayout);
            this.InitializeRow -= new InitializeRowEventHandler(ctlGridDataTable_InitializeRow);
            this.InitializeRow += new InitializeRowEventHandler(ctlGridDataTable_InitializeRow);
            this.MouseDown -= new System.Windows.Forms.MouseEventHandler(ctlGridDataTable_MouseDown);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(ctlGridDataTable_MouseDown);

            // The Refresh item is built here and appended to the end of the inherited context
            // menu's item list.
            ToolStripMenuItem_Refresh = new System.Windows.Forms.ToolStripMenuItem();
            ToolStripMenuItem_Refresh.Name = "ToolStripMenuItem_Refresh";
            // This flag is read only here, during construction, so changing it afterwards does not
            // add or remove the Ctrl+R shortcut on this item.
            if (this.input_WithContextMenuShortcutKeys)
            {
                ToolStripMenuItem_Refresh.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.R)));
            }
            ToolStripMenuItem_Refresh.Size = new System.Drawing.Size(248, 22);
            ToolStripMenuItem_Refresh.Text = "Refresh";
            ToolStripMenuItem_Refresh.Click += new EventHandler(ToolStripMenuItem_Refresh_Click);

            // The icon is looked up by the "refresh" key, using the platform, color and size held
            // in the shared static settings.
            ToolStripMenuItem_Refresh.Image = new clsResources().GetImage("refresh", _Variables.static_ToolStripMenuItem_ImagePlatform, _Variables.static_ToolStripMenuItem_ImageColor, _Variables.static_ToolStripMenuItem_ImageSize);

            // This overwrites the fixed "Refresh" caption set above with the localized text, which
            // falls back to "Refresh".
            ToolStripMenuItem_Refresh.Text = this.private_clsLanguages.GetText("global.Refresh", bradavel.foundation._Variables.static_LanguageNamespace, "Refresh");
            ToolStripMenuItem_Refresh.ToolTipText = this.private_clsLanguages.GetText("global.Refresh", bradavel.foundation._Variables.static_LanguageNamespace, "Refresh");

            this.ContextMenuStrip_ctlGrid.Items.Add(ToolStripMenuItem_Refresh);
        }

        protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
        {
            base.OnPaint(pe);
        }

        #endregion

        #region "Events"

        private void ctlGridDataTable_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // Bands with no columns are skipped, because indexing into an empty collection would
            // fail; with the default index 0, the first column is hidden or shown.
            foreach (UltraGridBand ultraGridBand1 in this.DisplayLayout.Bands)
            {
                if (ultraGridBand1.Columns.Count != 0)
                {
                    ultraGridBand1.Columns[this.input_IDColumn].Hidden = this.input_IDColumnHidden;
                }
            }

            if (!this.input_AllowAddNew)
            {
                this.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                this.DisplayLayout.AddNewBox.Hidden = true;
            }
            else
            {
                // Only "BOX", "TOP" and "BOTTOM" match, and the comparison is case-sensitive; any
                // other value leaves the add-new setting and the add-new box as they were.
                switch (this.input_AddNewType)
                {
                    case "BOX":
                        this.DisplayLayout.Override.AllowAddNew = AllowAddNew.Yes;
                        this.DisplayLayout.AddNewBox.Hidden = false;
                        break;

                    case "TOP":
                        this.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
                        this.DisplayLayout.AddNewBox.Hidden = true;
                        break;

                    case "BOTTOM":
                        this.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnBottom;
                        this.DisplayLayout.AddNewBox.Hidden = true;
                        break;

                    default:
                        break;
                }
            }

            if (this.input_AllowDelete)
            {
                this.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
            }
            else
            {
                this.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
            }

            if (this.input_AllowUpdate)
            {
                this.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            }
            else
            {
                this.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
            }

            // The ORDER column is looked up by its key in every band that has columns; an empty
            // name skips this step entirely.
            if (this.input_ORDERColumn != "")
            {
                foreach (UltraGridBand ultraGridBand1 in this.DisplayLayout.Bands)
                {
                    if (ultraGridBand1.Columns.Count != 0)
                    {
                        ultraGridBand1.Columns[this.input_ORDERColumn].Hidden = this.input_ORDERColumnHidden;
                    }
                }
            }

            this.private_IsInitialized = true;
        }

        private void ctlGridDataTable_InitializeRow(object sender, InitializeRowEventArgs e)
        {
        }

        /// <summary>
        /// Repeats Initialize's hiding on every mouse press, so these menu items stay hidden even
        /// if their visibility changed after Load.
        /// </summary>
        private void ctlGridDataTable_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (!this.input_AllowAddNew)
            {
                ToolStripMenuItem_CopySelectedRows.Visible = false;
                ToolStripMenuItem_PasteRows.Visible = false;
            }

            if (!this.input_AllowDelete)
            {
                ToolStripMenuItem_DeleteRows.Visible = false;
            }
        }

        #endregion

        public void Load()
        {
            // Initialize runs when no layout pass has happened yet, or on every call when the
            // override is set; a false result throws with the localized message.
            if (!this.private_IsInitialized || this.input_OverrideDoInitialize == true)
            {
                if (Initialize() == false)
                {
                    throw new System.Exception(this.Name + " " + this.private_clsLanguages.GetText("ctlGrid.Load.FailedToInitialize", bradavel.foundation._Variables.static_LanguageNamespace, "failed to initialize") + " !");
                }
            }

            if (LoadGrid() == false)
            {
                throw new System.Exception(this.Name + " " + this.private_clsLanguages.GetText("ctlGrid.Load.FailedToLoad", bradavel.foundation._Variables.static_LanguageNamespace, "failed to load") + " !");
            }
        }

        private bool Initialize()
        {
            if (!this.input_AllowAddNew)
            {
                ToolStripMenuItem_CopySelectedRows.Visible = false;
                ToolStripMenuItem_PasteRows.Visible = false;
            }

            if (!this.input_AllowDelete)
            {
                ToolStripMenuItem_DeleteRows.Visible = false;
            }

            return true;
        }

        private bool LoadGrid()
        {
            // A false flag does not reset a LoadStyle that was set on an earlier load.
            if (this.input_LoadOnDemand)
            {
                this.DisplayLayout.LoadStyle = LoadStyle.LoadOnDemand;
            }

            // A null input_DataTable leaves the grid unchanged, and LoadGrid still returns true.
            if (this.input_DataTable != null)
            {
                // input_WHERE uses DataView RowFilter syntax, for example "ID > 5"; an empty
                // string means no filter.
                if (this.input_WHERE != "")
                {
                    // Filtering
                    DataView dataView1 = new DataView(this.input_DataTable);
                    dataView1.RowFilter = this.input_WHERE;

                    // The merge goes into the table under DataSource, which holds a DataView
                    // after a filtered load.
                    if (this.DataSource != null)
                    {
                        // Set DataSource with other DataSource than Default
                        if (this.input_WithDataMerge && dataView1.Count != 0)
                        {
                            // Without a primary key, Merge would append duplicate rows instead of
                            // updating matching ones. The ID column becomes the key, and it must
                            // be unique.
                            if (this.input_DataTable.PrimaryKey == null || this.input_DataTable.PrimaryKey.Length == 0)
                            {
                                // The key is set on the caller's own table before Clone, so the
                                // clone inherits it and Merge can match rows by ID; the key stays
                                // on the caller's table after Load.
                                this.input_DataTable.PrimaryKey = new DataColumn[] { this.input_DataTable.Columns[this.input_IDColumn] };
                            }

                            // Clone copies the schema and constraints but no rows. ImportRow then
                            // copies only the rows that pass the filter; for example, rows with
                            // IDs 1, 2 and 3 under "ID > 1" give a copy holding rows 2 and 3.
                            DataTable dataTable1 = this.input_DataTable.Clone();
                            foreach (DataRowView dataRowView1 in dataView1)
                            {
                                dataTable1.ImportRow(dataRowView1.Row);
                            }

                            // The merge target is the table behind the current binding, whether
                            // that binding is the table itself or a DataView over it.
                            DataTable dataTable2 = GetMergeTarget();
                            // AcceptChanges marks the existing rows Unchanged, so Merge with
                            // preserveChanges false overwrites them. For example, an incoming row
                            // 2 with Name "b" replaces the bound row 2's "a". Bound rows that have
                            // no incoming match are kept.
                            dataTable2.AcceptChanges();
                            dataTable2.Merge(dataTable1, false);
                            // Marks the merged rows Unchanged, so the bound data shows no pending
                            // edits after a load.
                            dataTable2.AcceptChanges();
                            // A table bound by an unfiltered load still shows every row, so it is
                            // shown through the filter.
                            if (this.DataSource is DataTable)
                            {
                                // A table bound directly is replaced by a filtered view over it; a
                                // bound DataView already carries the current filter, which
                                // GetMergeTarget applied.
                                this.DataSource = new DataView(dataTable2, this.input_WHERE, "", DataViewRowState.CurrentRows);
                            }
                            // The bound object may be unchanged, so the display is redrawn to show
                            // the merged values.
                            this.Rows.Refresh(RefreshRow.RefreshDisplay, true);
                        }
                        else
                        {
                            // An empty filtered result, or merging turned off, binds the new view
                            // directly and replaces whatever was bound before.
                            this.DataSource = dataView1;
                        }
                    }
                    else
                    {
                        // Set DataSource with Default DataSource
                        this.DataSource = dataView1;
                    }
                }
                else
                {
                    if (this.DataSource != null)
                    {
                        // Set DataSource with other DataSource than Default
                        if (this.input_WithDataMerge && this.input_DataTable != null)
                        {
                            // Without a key, Merge would append the incoming rows instead of
                            // updating the matching ones, so the ID column becomes the caller's
                            // table's key.
                            if (this.input_DataTable.PrimaryKey == null || this.input_DataTable.PrimaryKey.Length == 0)
                            {
                                this.input_DataTable.PrimaryKey = new DataColumn[] { this.input_DataTable.Columns[this.input_IDColumn] };
                            }

                            // On this path input_WHERE is empty, so GetMergeTarget clears the
                            // filter of a view left by a filtered load; that view then shows every
                            // merged row.
                            DataTable dataTable2 = GetMergeTarget();
                            dataTable2.AcceptChanges();
                            dataTable2.Merge(this.input_DataTable, false);
                            dataTable2.AcceptChanges();
                        }
                        else
                        {
                            // With merging off, the grid rebinds straight to the caller's table
                            // and drops any earlier view or merged rows.
                            this.DataSource = this.input_DataTable;
                        }
                    }
                    else
                    {
                        // Set DataSource with Default DataSource
                        this.DataSource = this.input_DataTable;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Returns the table behind the current DataSource, which must be a DataView or a
        /// DataTable; any other type makes the cast throw. It is called only when DataSource is not
        /// null.
        /// </summary>
        private DataTable GetMergeTarget()
        {
            DataView dataView1 = this.DataSource as DataView;
            if (dataView1 == null)
            {
                return (DataTable)this.DataSource;
            }
            // Applies this load's filter to the bound view; for example, a view filtered by "ID >
            // 5" that is loaded with "ID > 10" narrows to the rows above 10.
            dataView1.RowFilter = this.input_WHERE;
            return dataView1.Table;
        }

        /// <summary>
        /// Reruns Load with whatever the input_ fields hold when the item is clicked, reloading
        /// from the current input_DataTable and input_WHERE.
        /// </summary>
        private void ToolStripMenuItem_Refresh_Click(object sender, EventArgs e)
        {
            this.Load();
        }

    }
}
