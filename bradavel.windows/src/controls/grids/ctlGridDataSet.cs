using System.Data;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using bradavel.languages.foundation;
using bradavel.resources;
using bradavel.windows.controls.grids.foundation;

namespace bradavel.windows.controls.grids
{
    /// <summary>
    /// Grid from a DataSet
    /// </summary>
    public class ctlGridDataSet : ctlGrid
    {
        /// <summary>
        /// in : DataSet
        /// </summary>
        public DataSet input_DataSet = null;

        /// <summary>
        /// out : LoadTime
        /// </summary>
        public string return_LoadTime = null;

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
        /// in : OverrideDoInitialize
        /// </summary>
        public bool input_OverrideDoInitialize = false;

        /// <summary>
        /// Set once the layout has been initialized; Load then skips Initialize unless
        /// input_OverrideDoInitialize is true.
        /// </summary>
        private bool private_IsInitialized = false;
        private clsLanguages private_clsLanguages = new clsLanguages();

        #region "Form"

        public ctlGridDataSet()
        {
            // Each handler is removed before it is added so that it is attached exactly once and
            // never fires twice.
            this.InitializeLayout -= new InitializeLayoutEventHandler(ctlGridDataSet_InitializeLayout);
            this.InitializeLayout += new InitializeLayoutEventHandler(ctlGridDataSet_InitializeLayout);
            this.InitializeRow -= new InitializeRowEventHandler(ctlGridDataSet_InitializeRow);
            this.InitializeRow += new InitializeRowEventHandler(ctlGridDataSet_InitializeRow);
            this.MouseDown -= new System.Windows.Forms.MouseEventHandler(ctlGridDataSet_MouseDown);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(ctlGridDataSet_MouseDown);
        }

        protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
        {
            base.OnPaint(pe);
        }

        #endregion

        #region "Events"

        /// <summary>
        /// Applies the input_ settings to the layout, so they must be set before the data source is
        /// bound. Bands with no columns are skipped, because indexing their columns would throw.
        /// </summary>
        private void ctlGridDataSet_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            foreach (UltraGridBand ultraGridBand1 in this.DisplayLayout.Bands)
            {
                // Only for ctlGridDataSet! 
                if (ultraGridBand1.Columns.Count != 0)
                {
                    // input_IDColumn is a column position, not a name, so it must be a valid index
                    // in every band that has columns, including child tables.
                    ultraGridBand1.Columns[this.input_IDColumn].Hidden = this.input_IDColumnHidden;
                }
            }

            if (!this.input_AllowAddNew)
            {
                // Blocks adding and also hides the add-new box, so that no way of adding rows is
                // left on screen.
                this.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                this.DisplayLayout.AddNewBox.Hidden = true;
            }
            else
            {
                // Any value other than BOX, TOP or BOTTOM leaves AllowAddNew as the grid already
                // had it, even though input_AllowAddNew is true.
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

            // An empty input_ORDERColumn leaves every column as it is. A name that is set must
            // exist in every band that has columns, or the lookup fails.
            if (this.input_ORDERColumn != "")
            {
                foreach (UltraGridBand ultraGridBand1 in this.DisplayLayout.Bands)
                {
                    // Only for ctlGridDataSet! 
                    if (ultraGridBand1.Columns.Count != 0)
                    {
                        ultraGridBand1.Columns[this.input_ORDERColumn].Hidden = this.input_ORDERColumnHidden;
                    }
                }
            }

            // From here on, Load no longer calls Initialize unless input_OverrideDoInitialize asks
            // for it.
            this.private_IsInitialized = true;
        }

        private void ctlGridDataSet_InitializeRow(object sender, InitializeRowEventArgs e)
        {
        }

        /// <summary>
        /// Menu entries are hidden again on each mouse down, so that later changes to the inputs
        /// take effect before the context menu opens.
        /// </summary>
        private void ctlGridDataSet_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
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

        /// <summary>
        /// Runs Initialize on the first call, or on every call when input_OverrideDoInitialize is
        /// true, then binds or merges the data. If either step returns false, Load throws an
        /// exception with a localized message.
        /// </summary>
        public void Load()
        {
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

        /// <summary>
        /// With no DataSource yet, the grid binds to the data set itself, or to a filtered view
        /// when input_WHERE is set. Once a DataSource exists, new data is merged into it when
        /// input_WithDataMerge is on, and rebound otherwise; a filtered merge then shows the merged
        /// first table through the filter. A null input_DataSet leaves the grid unchanged.
        /// </summary>
        private bool LoadGrid()
        {
            if (this.input_LoadOnDemand)
            {
                this.DisplayLayout.LoadStyle = LoadStyle.LoadOnDemand;
            }

            if (this.input_DataSet != null)
            {
                if (this.input_WHERE != "")
                {
                    // Filtering
                    DataView dataView1 = new DataView(this.input_DataSet.Tables[0]);
                    // input_WHERE uses DataView RowFilter syntax and filters only the first table.
                    // An invalid expression throws here.
                    dataView1.RowFilter = this.input_WHERE;

                    // The merge branch needs the current DataSource to be a DataSet. A DataView
                    // bound by an earlier filtered load is rebound to the new view instead.
                    if (this.DataSource != null)
                    {
                        // Set DataSource with other DataSource than Default
                        if (this.input_WithDataMerge && dataView1.Count != 0 && this.DataSource is DataSet)
                        {
                            // An empty filtered view skips the merge and rebinds to the view
                            // instead. The first table is merged with only the rows that pass
                            // the filter; the other tables are merged in full.
                            foreach (object dataTable2 in this.input_DataSet.Tables)
                            {
                                DataTable dataTable1 = (DataTable)dataTable2;
                                if (dataTable1 == dataView1.Table)
                                {
                                    dataTable1 = dataTable1.Clone();
                                    foreach (DataRowView dataRowView1 in dataView1)
                                    {
                                        dataTable1.ImportRow(dataRowView1.Row);
                                    }
                                }

                                if (dataTable1.PrimaryKey == null || dataTable1.PrimaryKey.Length == 0)
                                {
                                    // Merge matches rows by primary key. Without one, rows would
                                    // be appended instead of updated, so the ID column serves as
                                    // the key. For example, a row with key 5 overwrites the
                                    // existing row with key 5.
                                    dataTable1.PrimaryKey = new DataColumn[] { dataTable1.Columns[this.input_IDColumn] };
                                }

                                ((DataSet)this.DataSource).Tables[dataTable1.TableName].AcceptChanges();
                                ((DataSet)this.DataSource).Tables[dataTable1.TableName].Merge(dataTable1, false);
                                ((DataSet)this.DataSource).Tables[dataTable1.TableName].AcceptChanges();
                            }

                            // The bound data set still holds every row of an unfiltered load, so
                            // its merged first table is shown through the filter.
                            this.DataSource = new DataView(((DataSet)this.DataSource).Tables[dataView1.Table.TableName], this.input_WHERE, "", DataViewRowState.CurrentRows);
                            this.Rows.Refresh(RefreshRow.RefreshDisplay, true);
                        }
                        else
                        {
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
                    // Each table name in input_DataSet must already exist in the bound DataSet; a
                    // missing name returns null and the merge then throws.
                    if (this.DataSource != null)
                    {
                        // Set DataSource with other DataSource than Default
                        if (this.input_WithDataMerge && this.input_DataSet != null && this.DataSource is DataSet)
                        {
                            foreach (object dataTable2 in this.input_DataSet.Tables)
                            {
                                DataTable dataTable1 = (DataTable)dataTable2;
                                if (dataTable1.PrimaryKey == null || dataTable1.PrimaryKey.Length == 0)
                                {
                                    dataTable1.PrimaryKey = new DataColumn[] { dataTable1.Columns[this.input_IDColumn] };
                                }

                                ((DataSet)this.DataSource).Tables[dataTable1.TableName].AcceptChanges();
                                ((DataSet)this.DataSource).Tables[dataTable1.TableName].Merge(dataTable1, false);
                                ((DataSet)this.DataSource).Tables[dataTable1.TableName].AcceptChanges();
                            }
                        }
                        else
                        {
                            // Rebinding replaces the shown data completely and fires
                            // InitializeLayout again, so the column and permission settings are
                            // reapplied.
                            this.DataSource = this.input_DataSet;
                        }
                    }
                    else
                    {
                        // Set DataSource with Default DataSource
                        this.DataSource = this.input_DataSet;
                    }
                }
            }

            return true;
        }
    }
}
