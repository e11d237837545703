/*
 * Attribute grid that calls Save after a row update, unless it is the add row, and after rows are
 * deleted, so edits persist without a separate save step.
 */
using System;

namespace bradavel.windows.controls.grids
{
    public class ctlGridAttributesOnline : ctlGridAttributes
    {
        public ctlGridAttributesOnline()
            : base()
        {
            // Removing each handler before adding it keeps it attached only once.
            this.AfterRowUpdate -= new Infragistics.Win.UltraWinGrid.RowEventHandler(this.ctlGridDetailsOnline_AfterRowUpdate);
            this.AfterRowUpdate += new Infragistics.Win.UltraWinGrid.RowEventHandler(this.ctlGridDetailsOnline_AfterRowUpdate);

            this.AfterRowsDeleted -= new System.EventHandler(this.ctlGridDetailsOnline_AfterRowsDeleted);
            this.AfterRowsDeleted += new System.EventHandler(this.ctlGridDetailsOnline_AfterRowsDeleted);

        }

        private void ctlGridDetailsOnline_AfterRowUpdate(object sender, Infragistics.Win.UltraWinGrid.RowEventArgs e)
        {
            if (!e.Row.IsAddRow)
            {
                this.Save();
            }
        }

        private void ctlGridDetailsOnline_AfterRowsDeleted(object sender, System.EventArgs e)
        {
            this.Save();
        }

        /// <summary>
        /// Declared with new, so calls made through a ctlGridAttributes reference run the base Load
        /// instead.
        /// </summary>
        public new void Load()
        {
            base.Load();
        }
    }
}
