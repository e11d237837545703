/*
 * Binds an Infragistics grid to database data through input_clsData and writes user edits back.
 * The public input_ fields are set before Load, which runs Initialize to pick the data source mode
 * and optionally start an auto refresh thread, then LoadGrid to fetch rows and bind or merge them.
 * Row and cell events call one of two SaveData overloads; the full-table one then either posts a
 * reload to the UI thread or runs the refresh check. The private flags _IsLoading, _IsUpdateing,
 * _IsAddRow and _IsDeleteRow keep the load, save and refresh paths from triggering each other.
 * Close resets this state.
 */
using System;
using System.Data;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using bradavel.languages.foundation;
using bradavel.data;
using bradavel.windows.controls.grids.foundation;
using bradavel.foundation;
using bradavel.data.sqlserver;
using bradavel.foundation.threading;
using bradavel.data.enums;
using System.Threading;
using System.Windows.Forms;

namespace bradavel.windows.controls.grids
{
    public class ctlGridOnline : ctlGrid
    {

        // PUBLIC VARIABLES

        public DataTable input_DataTable;
        /// <summary>
        /// Data access object for loading, saving, identity lookup and change queries. It must be
        /// set for any database mode. It must also be set whenever input_AutoRefresh is true,
        /// because Initialize then reads its connection type.
        /// </summary>
        public clsData input_clsData;

        /// <summary>
        /// When input_Schema, input_Table and input_clsData are also set, Initialize marks the grid
        /// as both loadable and saveable. LoadGrid joins the three names as Database.Schema.Table
        /// in the FROM clause.
        /// </summary>
        public string input_Database = "";
        public string input_Schema = "";
        public string input_Table = "";

        /// <summary>
        /// Select-list prefix of the built query. LoadGrid appends " FROM " and the table, so this
        /// holds only the SELECT part, for example "SELECT ID, Name".
        /// </summary>
        public string input_SELECT = "SELECT * ";
        /// <summary>
        /// Appended verbatim after the table name, so it must carry its own WHERE keyword, or be
        /// empty to load all rows.
        /// </summary>
        public string input_WHERE = "";
        /// <summary>
        /// Appended verbatim and must include ORDER BY itself. When it is empty and
        /// input_ORDERColumn is set, LoadGrid orders by that column instead.
        /// </summary>
        public string input_ORDERBY = "";

        /// <summary>
        /// A non-empty query is loaded as is and makes the grid read-only. InitializeLayout turns
        /// off add, delete and update, and both SaveData overloads skip their work.
        /// </summary>
        public string input_SQLQuery = "";

        /// <summary>
        /// Column index hidden or shown in every band by InitializeLayout. It is separate from
        /// input_IDColumnName, which names the key column used for saving, merging, the primary key
        /// and identity writeback.
        /// </summary>
        public int input_IDColumn = 0;
        public string input_IDColumnName = "ID";
        public bool input_IDColumnHidden = true;
        /// <summary>
        /// When false, LoadGrid makes the ID column writable, nullable and not auto-incrementing. A
        /// new row can then exist with an empty ID until AfterRowUpdate writes back the database
        /// identity.
        /// </summary>
        public bool input_IDColumnWithIdentity = false;

        /// <summary>
        /// Column name used for a default ORDER BY and hidden according to input_ORDERColumnHidden.
        /// Every band with columns must contain it, because InitializeLayout indexes it by name.
        /// </summary>
        public string input_ORDERColumn = "";
        public bool input_ORDERColumnHidden = true;

        public bool input_AllowAddNew = false;
        public bool input_AllowDelete = false;
        public bool input_AllowUpdate = false;

        /// <summary>
        /// Matched exactly in InitializeLayout. Any other value, including lower case, leaves the
        /// grid's AllowAddNew setting as it was.
        /// </summary>
        public string input_AddNewType = "TOP"; // TOP for Top, BOTTOM for Botton, BOX for Box

        /// <summary>
        /// When true, LoadGrid sets the layout's LoadStyle to LoadOnDemand. When false, the current
        /// LoadStyle is left untouched.
        /// </summary>
        public bool input_LoadOnDemand = true;

        /// <summary>
        /// When a DataSource is already bound, LoadGrid merges the fresh result into it rather than
        /// rebinding. The merge is skipped right after an insert or delete.
        /// </summary>
        public bool input_WithDataMerge = true;

        /// <summary>
        /// When true, each edited cell is saved on its own through the single-value SaveData.
        /// AfterRowUpdate then saves the whole table only for newly added rows.
        /// </summary>
        public bool input_WithCellUpdate = false;

        /// <summary>
        /// Enables the background refresh that Initialize starts. The interval below is handed to
        /// the thread object unchanged.
        /// </summary>
        public bool input_AutoRefresh = false;
        public int input_AutoRefreshInterval = 10000;
        /// <summary>
        /// Checked on each refresh run; true sets the thread's stop flag. Initialize resets it to
        /// false whenever auto refresh starts.
        /// </summary>
        public bool input_AutoRefreshStop = false;

        /// <summary>
        /// After a full-table save, the refresh check runs synchronously instead of a posted Load.
        /// The grid then reloads only if the change marker has moved.
        /// </summary>
        public bool input_AutoRefreshForce = false;

        /// <summary>
        /// Makes every Load call Initialize again. In database mode that creates a new DataTable,
        /// attaches the table handlers again and starts the refresh thread again if enabled.
        /// </summary>
        public bool input_OverrideDoInitialize = false;

        /// <summary>
        /// LoadGrid builds a primary key from input_IDColumnName when the table has none.
        /// DataTable.Merge matches rows by primary key, so merging depends on it.
        /// </summary>
        public bool input_AutoCreatePrimaryKey = true;

        public string return_LoadTime;

        


        // PRIVATE VARIABLES
        clsLanguages private_clsLanguages = new clsLanguages();

        /// <summary>
        /// Query built or copied by LoadGrid and passed to input_clsData.SaveData together with the
        /// table. It stays empty until a database load has run.
        /// </summary>
        private string _SQLQuery = "";

        /// <summary>
        /// Set only at the end of InitializeLayout, not by Initialize. Load therefore keeps calling
        /// Initialize until the grid has raised its layout event.
        /// </summary>
        private bool _IsInitialized = false;
        /// <summary>
        /// True while Load runs. The edit handlers and the refresh check do nothing while it is
        /// set, so binding new rows does not cause saves.
        /// </summary>
        private bool _IsLoading = false;
        /// <summary>
        /// True while a database save runs. It blocks re-entrant saves from events raised during
        /// the save and stops the refresh check from reloading mid-save.
        /// </summary>
        private bool _IsUpdateing = false;

        // Make sure the Auto Refresh Function is only running one at the time
        private bool _AutoRefreshRunning = false;
        /// <summary>
        /// Change-marker text from the last refresh query. An empty value means no marker has been
        /// recorded yet.
        /// </summary>
        private string _AutoRefreshTimestamp = "";
        /// <summary>
        /// The first refresh run only records the marker and never reloads.
        /// </summary>
        private bool _AutoRefreshFirstRun = true;

        /// <summary>
        /// Close flags this object to stop and then replaces it with a fresh instance. A later
        /// Initialize therefore configures and starts a new thread object.
        /// </summary>
        clsThreading _ThreadAutoRefresh = new clsThreading();
        

        /// <summary>
        /// Set by AfterRowInsert and read by AfterRowUpdate for identity writeback. While it is
        /// set, LoadGrid rebinds instead of merging, then clears it.
        /// </summary>
        private bool _IsAddRow = false;
        /// <summary>
        /// Set before a delete save so that the following LoadGrid rebinds instead of merging.
        /// LoadGrid clears it.
        /// </summary>
        private bool _IsDeleteRow = false;

        /// <summary>
        /// LoadGrid queries the database only when Initialize has set this.
        /// </summary>
        private bool _DataSourceTypeDoLoad = false;
        /// <summary>
        /// The edit handlers write to the database only when Initialize has set this.
        /// </summary>
        private bool _DataSourceTypeDoSave = false;

        /// <summary>
        /// The connection's MARS setting, captured before auto refresh forces it on. Close writes
        /// it back for SQL Server connections.
        /// </summary>
        private bool _Original_WithMultipleActiveResultSets = false;



        // INITIALIZE
        public ctlGridOnline()
        {
            // Reassign events to make sure they are only called once ! 
            InitializeRow -= new InitializeRowEventHandler(ctlGridData_InitializeRow);
            InitializeRow += new InitializeRowEventHandler(ctlGridData_InitializeRow);

            InitializeLayout -= new InitializeLayoutEventHandler(ctlGridData_InitializeLayout);
            InitializeLayout += new InitializeLayoutEventHandler(ctlGridData_InitializeLayout);

            AfterCellUpdate -= new CellEventHandler(ctlGridData_AfterCellUpdate);
            AfterCellUpdate += new CellEventHandler(ctlGridData_AfterCellUpdate);

            AfterRowUpdate -= new RowEventHandler(ctlGridData_AfterRowUpdate);
            AfterRowUpdate += new RowEventHandler(ctlGridData_AfterRowUpdate);

            AfterRowsDeleted -= new EventHandler(ctlGridData_AfterRowsDeleted);
            AfterRowsDeleted += new EventHandler(ctlGridData_AfterRowsDeleted);

            AfterRowInsert -= new RowEventHandler(ctlGridData_AfterRowInsert);
            AfterRowInsert += new RowEventHandler(ctlGridData_AfterRowInsert);

            // MouseDown applies the same popup-menu hiding as Initialize, on every mouse press.
            MouseDown -= new System.Windows.Forms.MouseEventHandler(ctlGridData_MouseDown);
            MouseDown += new System.Windows.Forms.MouseEventHandler(ctlGridData_MouseDown);
        }


        // OnPaint
        protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
        {
            base.OnPaint(pe);
        }


        // ftEvents
        private void input_DataTable_RowChanged(object sender, System.Data.DataRowChangeEventArgs e)
        {
            return;
        }

        private void input_DataTable_RowDeleted(object sender, System.Data.DataRowChangeEventArgs e)
        {
            return;
        }

        private void input_DataTable_TableNewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            return;
        }

        /// <summary>
        /// Runs when the grid builds its layout. It hides the ID and order columns, maps the
        /// input_Allow flags to grid permissions and marks the grid initialized.
        /// </summary>
        private void ctlGridData_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // Hide the IDColumn (if there is one)
            foreach (UltraGridBand _band in DisplayLayout.Bands)
            {
                // Bands without columns are skipped. For the other bands input_IDColumn must be a
                // valid index; for example, 0 hides the first column of each band.
                if (_band.Columns.Count > 0)
                {
                    _band.Columns[input_IDColumn].Hidden = input_IDColumnHidden;
                }
            }

            // Configuration for the Grids with no SQLQuery
            if (input_SQLQuery == "")
            {
                // Change for AddNew
                if (input_AllowAddNew == false)
                {
                    DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                    DisplayLayout.AddNewBox.Hidden = true;
                }
                else
                {
                    switch (input_AddNewType)
                    {
                        // BOX uses a template row at the bottom plus the visible AddNew box. TOP
                        // and BOTTOM use a fixed add row and hide the box.
                        case "BOX":
                            {
                                DisplayLayout.Override.AllowAddNew = AllowAddNew.TemplateOnBottom;
                                DisplayLayout.AddNewBox.Hidden = false;
                                break;
                            }
                        case "TOP":
                            {
                                DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTopWithButton;
                                DisplayLayout.AddNewBox.Hidden = true;
                                break;
                            }
                        case "BOTTOM":
                            {
                                DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnBottom;
                                DisplayLayout.AddNewBox.Hidden = true;
                                break;
                            }
                    }
                }


                // Change for Delete
                if (input_AllowDelete == true)
                {
                    DisplayLayout.Override.AllowDelete = DefaultableBoolean.True;
                }
                else
                {
                    DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
                }

                // Change for Update
                if (input_AllowUpdate == true)
                {
                    DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
                }
                else
                {
                    DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
                }
            }

            // Configuration for the Grids with SQLQuery
            else
            {
                // Query grids are read-only regardless of input_AllowAddNew, input_AllowDelete and
                // input_AllowUpdate.
                DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
                DisplayLayout.AddNewBox.Hidden = true;

                DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;

                DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
            }

            // Now configure the ORDER Column
            if (input_ORDERColumn != "")
            {
                // Hide the ORDERColumn (if there is one)
                foreach (UltraGridBand _band in DisplayLayout.Bands)
                {
                    if (_band.Columns.Count > 0)
                    {
                        _band.Columns[input_ORDERColumn].Hidden = input_ORDERColumnHidden;
                    }
                }
            }

            _IsInitialized = true;

            return;
        }

        private void ctlGridData_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            return;
        }

        /// <summary>
        /// Saves one changed value only when all of these hold: cell-update mode is on, the grid is
        /// saveable, the row is a real data row (not the add or filter row), update is allowed, and
        /// no load or save is running.
        /// </summary>
        private void ctlGridData_AfterCellUpdate(object sender, CellEventArgs e)
        {
            if (input_WithCellUpdate == true)
            {
                if (_DataSourceTypeDoSave == true)
                {
                    if (e.Cell.Row.IsAddRow == false && e.Cell.Row.IsFilterRow == false)
                    {
                        if (input_AllowUpdate == true)
                        {
                            if (_IsLoading == false && _IsUpdateing == false)
                            {
                                // The row's ID cell is converted through its text to an int, so it
                                // must hold whole-number text; for example, "42" becomes 42. The
                                // column's ToString() supplies the column name.
                                SaveData(Convert.ToInt32(e.Cell.Row.Cells[input_IDColumnName].Value.ToString()), e.Cell.Value, e.Cell.Column.ToString(), input_Database, input_Schema, input_Table);
                            }
                        }
                    }
                }
            }
            return;
        }

        /// <summary>
        /// After rows are deleted, the whole table is saved, provided delete is allowed, the grid
        /// is saveable and no load or save is running.
        /// </summary>
        private void ctlGridData_AfterRowsDeleted(object sender, EventArgs e)
        {
            if (input_AllowDelete == true)
            {
                if (_IsLoading == false && _IsUpdateing == false)
                {
                    if (_DataSourceTypeDoSave == true)
                    {
                        // Setting this before SaveData makes the reload after the save rebind the
                        // table instead of merging.
                        _IsDeleteRow = true;
                        SaveData();
                    }
                }
            }

            return;
        }

        /// <summary>
        /// Saves the whole table after a row edit in row mode, or for a new row in either mode.
        /// Saving and updating must be allowed and no load or save may be running.
        /// </summary>
        private void ctlGridData_AfterRowUpdate(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
            if (input_WithCellUpdate == false || _IsAddRow == true)
            {
                if (_DataSourceTypeDoSave == true)
                {
                    if (input_AllowUpdate == true)
                    {
                        if (_IsLoading == false && _IsUpdateing == false)
                        {
                            SaveData();
                            // Handles a new row whose ID cell reads as empty text, such as DBNull.
                            // The last inserted identity from input_clsData is written into the
                            // cell and the row is committed. A zero identity leaves the cell as it
                            // is.
                            if (_IsAddRow == true)
                            {
                                // Set the New RowID into the {IDColumn}
                                if (e.Row.Cells[input_IDColumnName].Value != null)
                                {
                                    if (e.Row.Cells[input_IDColumnName].Value.ToString() == "")
                                    {
                                        if (input_clsData.GetLastInsertedIdentity != 0)
                                        {
                                            e.Row.Cells[input_IDColumnName].SetValue(input_clsData.GetLastInsertedIdentity, false);
                                            e.Row.Update();
                                        }
                                    }
                                }

                            }
                        }
                    }
                }
            }
            return;
        }

        /// <summary>
        /// Marks a new row for the next AfterRowUpdate. This happens only when adding is allowed,
        /// the grid is saveable and no load or save is running.
        /// </summary>
        private void ctlGridData_AfterRowInsert(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
            if (input_AllowAddNew == true)
            {
                if (_IsLoading == false && _IsUpdateing == false)
                {
                    if (_DataSourceTypeDoSave == true)
                    {
                        _IsAddRow = true;
                    }
                }
            }
            return;
        }

        private void ctlGridData_MouseDown(object sender, MouseEventArgs e)
        {
            if (input_AllowAddNew == false)
            {
                ToolStripMenuItem_CopySelectedRows.Visible = false;
                ToolStripMenuItem_PasteRows.Visible = false;
            }

            if (input_AllowDelete == false)
            {
                ToolStripMenuItem_DeleteRows.Visible = false;
            }
        }

        /// <summary>
        /// Method to Load the Grid
        /// </summary>
        public void Load()
        {
            // _IsLoading covers both steps, so events raised while binding do not trigger saves.
            _IsLoading = true;

            // Call the Initialize method
            if ((_IsInitialized == false || input_OverrideDoInitialize == true))
            {
                if (Initialize() == false)
                {
                    // The error text is the control name plus text that clsLanguages returns for
                    // the given key and language namespace.
                    throw new Exception(this.Name + " " + private_clsLanguages.GetText("ctlGrid.Load.FailedToInitialize", bradavel.foundation._Variables.static_LanguageNamespace, "failed to initialize") + " !");
                }
            }

            // Load the content of the Grid
            if (LoadGrid() == false)
            {
                throw new Exception(this.Name + " " + private_clsLanguages.GetText("ctlGrid.Load.FailedToLoad", bradavel.foundation._Variables.static_LanguageNamespace, "failed to load") + " !");
            }

            _IsLoading = false;

            return;
        }


        /// <summary>
        /// Resets the loading and refresh state so that the next Load initializes again, and flags
        /// the refresh thread to stop.
        /// </summary>
        public void Close()
        {
            _SQLQuery = "";
            _IsInitialized = false;
            _IsLoading = false;
            _IsUpdateing = false;
            _AutoRefreshRunning = false;
            _AutoRefreshTimestamp = "";

            // Make sure threads are stopped
            _ThreadAutoRefresh.input_StopThread = true;
            _ThreadAutoRefresh = new clsThreading();

            // Restore the original setting
            if (input_clsData != null && input_clsData.return_ConnectionType == clsEnums.ConnectionTypes.SQLServer)
            {
                ((clsSQLServer)input_clsData.return_ConnectionClass).input_WithMultipleActiveResultSets = _Original_WithMultipleActiveResultSets;
            }
        }



        /// <summary>
        /// Method to initialize the Grid
        /// </summary>
        /// <returns>bool - wether or not the function succeeded</returns>
        private bool Initialize()
        {
            // Check if all required values are there - for loading a DataTable from Columns
            if(input_Database != "" && input_Table != "" && input_Schema != "" && input_clsData != null)
            {
                // Database mode: a fresh empty DataTable is created, named after the table with
                // the schema as its Namespace. In this mode the grid can both load and save.
                _DataSourceTypeDoLoad = true;
                _DataSourceTypeDoSave = true;

                // Create the DataTable
                input_DataTable = new DataTable(input_Table, input_Schema);

                // Add the EventHandlers
                input_DataTable.RowChanged += new DataRowChangeEventHandler(input_DataTable_RowChanged);
                input_DataTable.RowDeleted += new DataRowChangeEventHandler(input_DataTable_RowDeleted);
                input_DataTable.TableNewRow += new DataTableNewRowEventHandler(input_DataTable_TableNewRow);
            }
            else
            {
                if (input_SQLQuery == "")
                {
                    // Check if a DataTable ist yet existing
                    if (input_DataTable != null)
                    {
                        // Caller-supplied table with no query: nothing is loaded. Saving is
                        // enabled only if the table has a name and a namespace and input_Database
                        // is set.
                        if (input_DataTable.TableName != "" && input_DataTable.Namespace != "" && input_Database != "")
                        {
                            _DataSourceTypeDoSave = true;
                        }
                        else
                        {
                            _DataSourceTypeDoSave = false;
                        }

                        // Add the EventHandlers
                        input_DataTable.RowChanged += new DataRowChangeEventHandler(input_DataTable_RowChanged);
                        input_DataTable.RowDeleted += new DataRowChangeEventHandler(input_DataTable_RowDeleted);
                        input_DataTable.TableNewRow += new DataTableNewRowEventHandler(input_DataTable_TableNewRow);
                    }
                }
                else
                {
                    // Query mode: load only. _DataSourceTypeDoSave keeps its previous value.
                    _DataSourceTypeDoLoad = true;
                }
            }

            // Init the Auto Refresh
            if (input_AutoRefresh == true)
            {
                // On SQL Server the connection's MARS flag is saved and then switched on before
                // the thread starts.
                if (input_clsData.return_ConnectionType == clsEnums.ConnectionTypes.SQLServer)
                {
                    // Save the original setting
                    _Original_WithMultipleActiveResultSets = ((clsSQLServer)input_clsData.return_ConnectionClass).input_WithMultipleActiveResultSets;

                    // Only for SQL Server
                    ((clsSQLServer)input_clsData.return_ConnectionClass).input_WithMultipleActiveResultSets = true;
                }

                input_AutoRefreshStop = false;

                // Set the Interval Properties
                _ThreadAutoRefresh.input_WithInterval = true;
                _ThreadAutoRefresh.input_Interval = input_AutoRefreshInterval;

                // Start the Thrtead
                _ThreadAutoRefresh.input_ThreadPriority = ThreadPriority.Normal;
                _ThreadAutoRefresh.input_ProcessorAffinityString = "1";
                _ThreadAutoRefresh.input_ThreadName = "ThreadAutoRefresh." + this.Name;
                // AutoRefreshTimerRun is handed to the thread as its work method, with the
                // interval and name set above.
                _ThreadAutoRefresh.StartThread(AutoRefreshTimerRun);
            }

            // Configure Visible/Invisible Popup Menu Items
            if (input_AllowAddNew == false)
            {
                ToolStripMenuItem_CopySelectedRows.Visible = false;
                ToolStripMenuItem_PasteRows.Visible = false;
            }

            if (input_AllowDelete == false)
            {
                ToolStripMenuItem_DeleteRows.Visible = false;
            }

            return true;
        }

        /// <summary>
        /// Method to Load the content of the Grid
        /// </summary>
        /// <returns>bool - wether or not the function succeeded</returns>
        private bool LoadGrid()
        {
            // Set the Cursor
            Cursor.Current = Cursors.WaitCursor;

            // Configure Load on demand
            if (input_LoadOnDemand == true)
            {
                // The layout's LoadStyle is changed only to LoadOnDemand, never back.
                DisplayLayout.LoadStyle = LoadStyle.LoadOnDemand;
            }

            // Load - only do that if there are DataSourceType Info's given
            if (_DataSourceTypeDoLoad == true)
            {
                // Set Query for Loading
                if (input_SQLQuery == "" && input_Database != "" && input_Schema != "" && input_Table != "")
                {
                    // Example: input_SELECT "SELECT * ", Database "db", Schema "dbo", Table
                    // "Items", WHERE "WHERE Active = 1", ORDERColumn "Pos" and an empty ORDERBY
                    // give "SELECT *  FROM db.dbo.Items WHERE Active = 1 ORDER BY [Pos]".
                    _SQLQuery = input_SELECT + " FROM " + input_Database + "." + input_Schema + "." + input_Table + " " + input_WHERE;
                    if (input_ORDERBY == "" && input_ORDERColumn != "")
                    {
                        _SQLQuery = _SQLQuery + " ORDER BY [" + input_ORDERColumn + "]";
                    }
                    else
                    {
                        _SQLQuery = _SQLQuery + " " + input_ORDERBY;
                    }
                }
                else
                {
                    // In the modes Initialize sets, this branch means input_SQLQuery is non-empty,
                    // since database mode with no query always takes the branch above.
                    _SQLQuery = input_SQLQuery;
                }

                // Load the Data
                if (input_DataTable != null)
                {
                    // After the first bind, this table is the same object as DataSource. With
                    // merge enabled, the bound table is therefore emptied here and refilled from
                    // the new result by the Merge below.
                    input_DataTable.Clear();
                }
                input_DataTable = input_clsData.GetDataTable(_SQLQuery, input_Table, input_Schema, true);
            }


            // Create the Primary Key
            if (input_AutoCreatePrimaryKey == true)
            {
                if (input_DataTable.PrimaryKey == null || input_DataTable.PrimaryKey.Length == 0)
                {
                    // The key is taken from the column named by input_IDColumnName, not from
                    // input_IDColumn.
                    input_DataTable.PrimaryKey = new DataColumn[] { input_DataTable.Columns[input_IDColumnName] };
                }

                if (input_IDColumnWithIdentity == false)
                {
                    input_DataTable.Columns[input_IDColumnName].AutoIncrement = false;
                    input_DataTable.Columns[input_IDColumnName].AllowDBNull = true;
                    input_DataTable.Columns[input_IDColumnName].ReadOnly = false;
                }
            }


            // Set the DataSource
            if (DataSource != null)
            {
                // The merge path keeps the existing bound table. A missing ID column name, or a
                // pending add or delete, forces a plain rebind instead.
                if (input_WithDataMerge == true && input_IDColumnName != "" && _IsAddRow == false && _IsDeleteRow == false)
                {
                    ((DataTable)DataSource).Merge(input_DataTable, false);
                    ((DataTable)DataSource).AcceptChanges();
                    // Merge is called with preserveChanges false, so incoming values overwrite the
                    // current ones. AcceptChanges on both tables then leaves no pending changes
                    // for a later save to push back.
                    input_DataTable.AcceptChanges();

                    // Delete all rows that don't exist in the original DataTable anymore (if deletion is allowed)
                    if (input_AllowDelete)
                    {
                        // IDs are read from this copy because a row marked by Delete can no longer
                        // have its current values read. Delete only marks the row, so the indexes
                        // stay aligned until AcceptChanges.
                        DataTable _DataTable = ((DataTable)DataSource).Copy();

                        for (int _i = 0, _selectcount = ((DataTable)DataSource).Rows.Count; _i < _selectcount; _i++)
                        {
                            DataView _DataView = new DataView(input_DataTable);
                            // The ID text is inserted unquoted, for example "ID = 42 ", so the
                            // filter works only for numeric IDs.
                            _DataView.RowFilter = input_IDColumnName + " = " + _DataTable.Rows[_i][input_IDColumnName].ToString() + " ";
                            // A bound row with no match in the fresh result is marked deleted. The
                            // AcceptChanges below then removes it.
                            if (_DataView.Count == 0)
                            {
                                ((DataTable)DataSource).Rows[_i].Delete();
                            }
                        }
                    }

                    ((DataTable)DataSource).AcceptChanges();
                    // With the deleted rows removed, both tables now have no pending changes.
                    input_DataTable.AcceptChanges();
                }
                else
                {
                    // Rebinding replaces the grid's data source with the freshly loaded table.
                    DataSource = input_DataTable;
                }
            }
            else
            {
                // The first load, or a grid with no source yet, binds the table directly.
                DataSource = input_DataTable;
            }

            // Both flags apply to one reload only.
            _IsAddRow = false;
            _IsDeleteRow = false;

            return true;
        }



        /// <summary>
        /// Method to Save the Grid
        /// </summary>
        private void SaveData()
        {
            // Save the Changes - only do that if there is no SQLQuery
            if (input_SQLQuery == "")
            {
                // Only grids without a custom query save. _IsUpdateing is cleared in finally, so a
                // failed save still throws with the flag reset.
                _IsUpdateing = true;

                try
                {
                    input_clsData.SaveData((DataTable)DataSource, _SQLQuery);
                }
                finally
                {
                    _IsUpdateing = false;
                }


                // The forced path reloads only if the change marker moved. The other path always
                // reloads.
                if (input_AutoRefreshForce == true)
                {
                    _IsUpdateing = false;
                    AutoRefreshTimerRun();
                }
                else
                {
                    // BeginInvoke posts Load to the control's UI thread, so it runs after the
                    // current grid event handler returns.
                    BeginInvoke((MethodInvoker)delegate
                    {
                        this.Load();
                    });
                }
            }
        }

        
        /// <summary>
        /// Method to Save to the Changes for one Value
        /// </summary>
        /// <returns>Nothing</returns>
        private void SaveData(int _ID, object _Value, string _Column, string _Database, string _Schema, string _Table)
        {
            // Save the Value - only do that if there is no SQLQuery
            if (input_SQLQuery == "")
            {
                // Writes one value for the row with this ID. Unlike the full-table save, it
                // schedules no reload.
                _IsUpdateing = true;
                try
                {
                    input_clsData.SaveData(_ID, _Value, _Column, _Database, _Schema, _Table);
                }
                finally
                {
                    _IsUpdateing = false;
                }
            }
        }

        
        // AutoRefresh
        public void AutoRefreshTimerRun()
        {
            // Do not Refresh if there is a new row open or a row in edit mode
            bool _IsTyping = false;

            // Stop the Refreshing
            if (input_AutoRefreshStop == true)
            {
                // This only flags the thread; the rest of this run still executes.
                _ThreadAutoRefresh.input_StopThread = true;
            }

            // The grid is not refreshed while the active row is the add row or the filter row.
            if (ActiveRow != null)
            {
                if (ActiveRow.IsAddRow == true || ActiveRow.IsFilterRow == true)
                {
                    _IsTyping = true;
                }
            }

            // Do the AutoRefresh
            if (_AutoRefreshRunning == false && _IsUpdateing == false && _IsTyping == false && _IsLoading == false)
            {
                // This flag stops overlapping runs, whether they come from the thread or from a
                // forced save.
                _AutoRefreshRunning = true;

                // Cretate a "dirty flag" to check if the grid content should be reloaded or not.
                // The Query to create the "dirty flag" should be checked in every record deleting / updating / inserting thing for performance reasons
                if (_DataSourceTypeDoSave == true)
                {
                    string _LastUpdated = "";

                    // Get the new Refresh Timestamp 
                    DataTable _table = input_clsData.GetDataTable(input_clsData.GetTableChangedQuery(input_Database, input_Schema, input_Table));
                    // Row 0, column 0 of the change query result is the marker, compared as text.
                    _LastUpdated = _table.Rows[0][0].ToString();

                    // If no marker is stored yet, or this is the first run, the new marker is only
                    // recorded.
                    if (_AutoRefreshTimestamp != "" && _AutoRefreshFirstRun == false)
                    {
                        // Check if Update is needed
                        if (_AutoRefreshTimestamp != _LastUpdated)
                        {
                            if (_IsUpdateing == false && _IsLoading == false)
                            {
                                // Save the Value
                                _AutoRefreshTimestamp = _LastUpdated;

                                // Load touches the grid, so it is posted to the control's UI
                                // thread.
                                BeginInvoke((MethodInvoker)delegate
                                {
                                    this.Load();
                                });
                            }
                        }
                    }
                    else
                    {
                        _AutoRefreshTimestamp = _LastUpdated;
                    }
                }

                // Grids that cannot save skip the change query and only reset these flags.
                _AutoRefreshFirstRun = false;
                _AutoRefreshRunning = false;
            }
        }

    }
}
