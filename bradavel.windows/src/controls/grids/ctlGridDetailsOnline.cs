using System;

namespace bradavel.windows.controls.grids
{
    public class ctlGridDetailsOnline : ctlGridDetails
    {
        public ctlGridDetailsOnline()
        {
            // Reassign events to make sure they are only called once ! 
            AfterRowUpdate -= new Infragistics.Win.UltraWinGrid.RowEventHandler(ctlGridDetailsOnline_AfterRowUpdate);
            // Unsubscribing first keeps the handler attached once, even if this code runs again on
            // the same instance.
            AfterRowUpdate += new Infragistics.Win.UltraWinGrid.RowEventHandler(ctlGridDetailsOnline_AfterRowUpdate);
            AfterRowsDeleted -= new EventHandler(ctlGridDetailsOnline_AfterRowsDeleted);
            AfterRowsDeleted += new EventHandler(ctlGridDetailsOnline_AfterRowsDeleted);
        }

        private void ctlGridDetailsOnline_AfterRowUpdate(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
            // The add row is skipped, so a template row that is still being filled in is not
            // written back yet.
            if (e.Row.IsAddRow == false)
            {
                return_clsDetailTables.SaveData();
            }

            return;
        }

        private void ctlGridDetailsOnline_AfterRowsDeleted(object sender, EventArgs e)
        {
            // Every delete writes the detail rows back at once, so a deleted row is never only in
            // memory.
            return_clsDetailTables.SaveData();
            return;
        }

        /// <summary>
        /// Method to Load the Grid
        /// </summary>
        public void Load()
        {
            // call the base load
            base.Load();
            
            // Save the Data
            return_clsDetailTables.SaveData();

            // Reload the Details
            return_clsDetailTables.Reload_Details_Table();

            // Set the new DataSource
            DataSource = return_clsDetailTables.return_DataTable_Details;

            // Select the first line - if lines are there
            if (Rows.Count > 0)
            {
                // Only the first row is selected, and only when rows exist, because indexing an
                // empty Rows collection would throw.
                Rows[0].Selected = true;
            }

            return;
        }
    }
}
