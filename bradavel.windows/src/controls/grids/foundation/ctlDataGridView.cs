/*
 * A DataGridView subclass whose SetLayout styles the grid from layout settings. It sets the font
 * through clsLayout, then reads background, text, grid-line, cell and header colors by keys
 * prefixed "ctlDataGridView." in the static layout namespace. Each lookup passes the property's
 * current value alongside the key and casts the result to Color, so each stored entry must be a
 * Color. SetLayout must be called explicitly; the constructor does nothing.
 */
using System;
using System.Windows.Forms;
using bradavel.data;
using bradavel.data.enums;
using System.Drawing;
using bradavel.layout.windows;
using bradavel.resources;
using bradavel.foundation.settings;
using bradavel.languages.foundation;

namespace bradavel.windows.controls.grids.foundation
{
    public class ctlDataGridView : DataGridView
    {

        // SetLayout 
        public void SetLayout()
        {
            clsLayout _clsLayout = new clsLayout();
            // The font is applied first, using the same key prefix and namespace as the colors.
            _clsLayout.SetFont(this, "ctlDataGridView", _Variables.static_LayoutNamespace);

            // BackgroundColor for DataGridView
            BackgroundColor = (Color)_clsLayout.GetLayout("ctlDataGridView.BackgroundColor", BackgroundColor, _Variables.static_LayoutNamespace);

            // TextColor for DataGridView
            ForeColor = (Color)_clsLayout.GetLayout("ctlDataGridView.ForeColor", ForeColor, _Variables.static_LayoutNamespace);

            // GridColor for DataGridView
            GridColor = (Color)_clsLayout.GetLayout("ctlDataGridView.GridColor", GridColor, _Variables.static_LayoutNamespace);
            // Colors for DefaultCells
            this.DefaultCellStyle.BackColor = (Color)_clsLayout.GetLayout("ctlDataGridView.DefaultCellStyle.BackColor", this.DefaultCellStyle.BackColor, _Variables.static_LayoutNamespace);
            // The default cell colors apply to every cell that has no more specific style.
            this.DefaultCellStyle.ForeColor = (Color)_clsLayout.GetLayout("ctlDataGridView.DefaultCellStyle.ForeColor", this.DefaultCellStyle.ForeColor, _Variables.static_LayoutNamespace);

            // Colors for Headers
            this.ColumnHeadersDefaultCellStyle.BackColor = (Color)_clsLayout.GetLayout("ctlDataGridView.ColumnHeadersDefaultCellStyle.BackColor", this.ColumnHeadersDefaultCellStyle.BackColor, _Variables.static_LayoutNamespace);
            // Column and row header colors are read separately, so the two header kinds can
            // differ.
            this.ColumnHeadersDefaultCellStyle.ForeColor = (Color)_clsLayout.GetLayout("ctlDataGridView.ColumnHeadersDefaultCellStyle.ForeColor", this.ColumnHeadersDefaultCellStyle.ForeColor, _Variables.static_LayoutNamespace);
            this.RowHeadersDefaultCellStyle.BackColor = (Color)_clsLayout.GetLayout("ctlDataGridView.RowHeadersDefaultCellStyle.BackColor", this.RowHeadersDefaultCellStyle.BackColor, _Variables.static_LayoutNamespace);
            this.RowHeadersDefaultCellStyle.ForeColor = (Color)_clsLayout.GetLayout("ctlDataGridView.RowHeadersDefaultCellStyle.ForeColor", this.RowHeadersDefaultCellStyle.ForeColor, _Variables.static_LayoutNamespace);

            // No Gradients for Headers
            this.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;
            this.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;
            // Header borders are flat and visual styles are off. With EnableHeadersVisualStyles
            // true, Windows Forms draws the headers with the system theme and ignores the header
            // colors set above.
            this.EnableHeadersVisualStyles = false;


            return;
        }

        private clsLanguages private_clsLanguages = new clsLanguages();
        private clsSettings private_clsSettings = new clsSettings();
        private clsResources private_clsResources = new clsResources();

        public ctlDataGridView()
        {
        }
    }



}
