/*
 * Extends the Infragistics UltraGrid into a details grid whose look comes from external layout and
 * language lookups. The constructor hooks two grid events. InitializeLayout sets selection, row
 * selectors, a localized group-by prompt and optional decimal formatting for band 0, then calls
 * SetLayout. InitializeRow sizes each row the first time it is initialized. SetLayout resets the
 * override appearances, then rebuilds spacing, border styles, band 0 header flags, fifteen
 * appearance objects and every value-list appearance from clsLayout keys prefixed with
 * ctlGridDetails. The public input_ fields are only read inside those handlers, so they must be
 * set before the grid's layout and rows are initialized to take effect.
 */
using Infragistics.Win.UltraWinGrid;
using bradavel.layout.foundation;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.windows.controls.grids.foundation
{
    /// <summary>
    /// Details Ultra Grid custom control class
    /// </summary>
    public class ctlGridDetails : UltraGrid
    {

        // properties
        public bool input_WithFormatDecimal = false;
        /// <summary>
        /// Text appended after the decimal point of the format built in the InitializeLayout
        /// handler. Each 0 forces one digit, so the default gives four fixed decimals and "00"
        /// would give two. It is read only when input_WithFormatDecimal is true.
        /// </summary>
        public string input_DecimalPlaces = "0000";
        /// <summary>
        /// Fixed height in pixels for every newly initialized row. The default 0 means no fixed
        /// height and hands sizing over to input_RowHeightAutoAdjust.
        /// </summary>
        public int input_RowHeight = 0;
        /// <summary>
        /// Consulted only while input_RowHeight is 0. When true, the InitializeRow handler cuts
        /// rows taller than half the control down to 40% of its height.
        /// </summary>
        public bool input_RowHeightAutoAdjust = true;
        /// <summary>
        /// Read in the InitializeLayout handler to switch the row selector column on or off.
        /// Changing it afterwards has no effect until the layout is initialized again.
        /// </summary>
        public bool input_WithRowSelectors = true;

        /// <summary>
        /// Supplies the localized group-by box prompt in the InitializeLayout handler.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
        /// <summary>
        /// Source of every spacing, border, header and appearance value applied in SetLayout, and
        /// of the fonts set through SetFont.
        /// </summary>
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

        /// <summary>
        /// Details ultra grid custom control constructor class
        /// </summary>
        public ctlGridDetails()
        {
            // Each handler is removed before it is added, so this instance holds at most one
            // subscription to it. A double subscription would run the layout styling and row
            // sizing twice per event.
            this.InitializeLayout -= new InitializeLayoutEventHandler(ctlGridDetails_InitializeLayout);
            this.InitializeLayout += new InitializeLayoutEventHandler(ctlGridDetails_InitializeLayout);
            this.InitializeRow -= new InitializeRowEventHandler(ctlGridDetails_InitializeRow);
            this.InitializeRow += new InitializeRowEventHandler(ctlGridDetails_InitializeRow);
        }

        /// <summary>
        /// Event for grid initialize layout.
        /// </summary>
        private void ctlGridDetails_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // The prompt is looked up by key in the configured language namespace, with the
            // English sentence passed as the third argument. It is prefixed with four spaces that
            // indent it inside the box.
            this.DisplayLayout.GroupByBox.Prompt = "    " + private_clsLanguages.GetText(
                "global.GroupByBox.Prompt",
                bradavel.foundation._Variables.static_LanguageNamespace,
                "Drag a column header here to group by that column"
                );
            // The box is hidden right after its prompt is set, so the text only shows if other
            // code unhides the group-by box.
            this.DisplayLayout.GroupByBox.Hidden = true;

            // Extended selection lets the user select several rows at once, for example with Shift
            // or Ctrl clicks.
            this.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
            this.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.Default;
            // The DefaultableBoolean is set explicitly to True or False rather than left at
            // Default, so this flag, not the grid default, decides whether row selectors show.
            if (this.input_WithRowSelectors)
                this.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            else
                this.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;

            // columns
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn oColumn in this.DisplayLayout.Bands[0].Columns)
            {
                // Only band 0 is scanned, so columns of child bands keep their own format. The
                // flag check sits inside the loop, so with the flag false the loop still runs but
                // changes nothing.
                if (this.input_WithFormatDecimal == true)
                {
                    // The data type's full name is compared as text, so only decimal and double
                    // columns match. Float (System.Single) and integer columns are left
                    // unformatted.
                    if (oColumn.DataType.ToString() == "System.Decimal" | oColumn.DataType.ToString() == "System.Double")
                    {
                        // Columns[oColumn.Index] is the same column as oColumn. With the default
                        // places the format string is "##,###,####.0000". Read as a .NET custom
                        // numeric format, the commas only switch on culture group separators. So
                        // 1234567.5 shows as 1,234,567.5000 under a comma-grouping culture, and
                        // 0.5 shows as .5000 because # prints no leading zero.
                        this.DisplayLayout.Bands[0].Columns[oColumn.Index].Format = "##,###,####." + this.input_DecimalPlaces;
                        // Formatted numeric columns are right-aligned so that values with a fixed
                        // number of decimals line up on the decimal point.
                        this.DisplayLayout.Bands[0].Columns[oColumn.Index].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                    }
                }
            }

            this.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.Default;

            // SetLayout runs at the end of every layout initialization, after the columns of the
            // bound band exist, so its value-list loop sees the current columns. It is also
            // public, so callers can reapply the styling later.
            this.SetLayout();
        }

        /// <summary>
        /// event for initialize row
        /// </summary>
        private void ctlGridDetails_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            // ReInitialize is true when an already initialized row is initialized again. Sizing
            // only on the first pass keeps a height the user has since changed from being reset on
            // every refresh.
            if (e.ReInitialize == false)
            {
                // A nonzero fixed height always wins, and auto adjust is not consulted in that
                // case.
                if (this.input_RowHeight != 0)
                {
                    // The fixed height is applied as is, with no check against the control height.
                    e.Row.Height = this.input_RowHeight;
                }
                else
                {
                    // With auto adjust off and no fixed height, the row keeps the height the grid
                    // gave it.
                    if (this.input_RowHeightAutoAdjust == true)
                    {
                        // The threshold is half the control height: Height minus Height/100*50.
                        // The arithmetic is done in decimal so the division by 100 keeps its
                        // fraction instead of truncating as integer division would.
                        // Convert.ToInt32 then rounds to the nearest integer, with halves going to
                        // the even neighbour; with Height 301 the threshold is 150.5, which rounds
                        // to 150.
                        if (e.Row.Height > Convert.ToInt32(Convert.ToDecimal(this.Height) - ((Convert.ToDecimal(this.Height) / 100) * 50)))
                        {
                            // An oversized row is set to 40% of the control height (Height minus
                            // 60% of Height). With Height 300 the threshold is 150, so a 180 pixel
                            // row becomes 300 − 180 = 120 pixels, while a 140 pixel row is left
                            // unchanged. A control of Height 0 gives 0 for both values.
                            e.Row.Height = Convert.ToInt32(Convert.ToDecimal(this.Height) - ((Convert.ToDecimal(this.Height) / 100) * 60));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Applies the configured styling to the whole grid in this order: overrides, band 0 header
        /// flags, appearance objects, then value-list appearances. Each value is read from
        /// clsLayout by a key that mirrors the grid property path. The grid's current value is
        /// passed as the second argument, and the result is cast to the property's type. A value of
        /// the wrong type makes that cast throw, which stops the method partway with the earlier
        /// properties already applied.
        /// </summary>
        public void SetLayout()
        {
            // Resetting first clears appearances left on the override by an earlier call, so the
            // override appearance values passed to GetLayout below are the reset ones and repeated
            // calls start from the same base. DisplayLayout.Appearance and value-list appearances
            // are not part of the override, so they keep what an earlier call set.
            this.DisplayLayout.Override.ResetAppearances();

            // display layout override
            this.DisplayLayout.Override.RowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSpacingBefore", this.DisplayLayout.Override.RowSpacingBefore, _Variables.static_LayoutNamespace).ToString());
            // Spacing values pass through ToString and int.Parse, so the stored value may be an
            // int or any object whose text is an integer, such as "2". Text that is not an integer
            // throws FormatException. This differs from the direct casts used for the enum, bool
            // and int values further down.
            this.DisplayLayout.Override.RowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSpacingAfter", this.DisplayLayout.Override.RowSpacingAfter, _Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.CellSpacing = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.CellSpacing", this.DisplayLayout.Override.CellSpacing, _Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.CellPadding = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.CellPadding", this.DisplayLayout.Override.CellPadding, _Variables.static_LayoutNamespace).ToString());
            // The template add-row, filter-row and group-by-row spacings below use the same key
            // pattern and parse rule as the row spacings above.
            this.DisplayLayout.Override.TemplateAddRowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowSpacingBefore", this.DisplayLayout.Override.TemplateAddRowSpacingBefore, _Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.TemplateAddRowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowSpacingAfter", this.DisplayLayout.Override.TemplateAddRowSpacingAfter, _Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.FilterRowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.FilterRowSpacingBefore", this.DisplayLayout.Override.FilterRowSpacingBefore, _Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.FilterRowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.FilterRowSpacingAfter", this.DisplayLayout.Override.FilterRowSpacingAfter, _Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.GroupByRowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.GroupByRowSpacingBefore", this.DisplayLayout.Override.GroupByRowSpacingBefore, _Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.GroupByRowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.GroupByRowSpacingAfter", this.DisplayLayout.Override.GroupByRowSpacingAfter, _Variables.static_LayoutNamespace).ToString());
            // Enum values are unboxed directly, so the stored object must be the boxed enum or a
            // boxed value of its underlying type. A string holding the member's name would throw
            // InvalidCastException.
            this.DisplayLayout.BorderStyle = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.BorderStyle", this.DisplayLayout.BorderStyle, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.RowSelectorHeaderStyle = (RowSelectorHeaderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSelectorHeaderStyle", this.DisplayLayout.Override.RowSelectorHeaderStyle, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.HeaderStyle = (Infragistics.Win.HeaderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.HeaderStyle", this.DisplayLayout.Override.HeaderStyle, _Variables.static_LayoutNamespace);

            // display layout override border style
            this.DisplayLayout.Override.BorderStyleCell = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleCell", this.DisplayLayout.Override.BorderStyleCell, _Variables.static_LayoutNamespace);
            // Each override element's border style is read under a key that appends the property
            // name to ctlGridDetails.DisplayLayout.Override. It uses the same direct enum cast as
            // the layout border style.
            this.DisplayLayout.Override.BorderStyleFilterCell = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleFilterCell", this.DisplayLayout.Override.BorderStyleFilterCell, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleFilterOperator = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleFilterOperator", this.DisplayLayout.Override.BorderStyleFilterOperator, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleFilterRow = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleFilterRow", this.DisplayLayout.Override.BorderStyleFilterRow, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleHeader = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleHeader", this.DisplayLayout.Override.BorderStyleHeader, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleRow = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleRow", this.DisplayLayout.Override.BorderStyleRow, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleRowSelector = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleRowSelector", this.DisplayLayout.Override.BorderStyleRowSelector, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSpecialRowSeparator = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleSpecialRowSeparator", this.DisplayLayout.Override.BorderStyleSpecialRowSeparator, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryFooter = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleSummaryFooter", this.DisplayLayout.Override.BorderStyleSummaryFooter, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryFooterCaption = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleSummaryFooterCaption", this.DisplayLayout.Override.BorderStyleSummaryFooterCaption, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryValue = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleSummaryValue", this.DisplayLayout.Override.BorderStyleSummaryValue, _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleTemplateAddRow = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.BorderStyleTemplateAddRow", this.DisplayLayout.Override.BorderStyleTemplateAddRow, _Variables.static_LayoutNamespace);

            // display layout 
            this.DisplayLayout.Bands[0].HeaderVisible = (bool)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.HeaderVisible", this.DisplayLayout.Bands[0].HeaderVisible, _Variables.static_LayoutNamespace);
            // ColHeadersVisible controls the column header row, separately from the band header
            // controlled by HeaderVisible above.
            this.DisplayLayout.Bands[0].ColHeadersVisible = (bool)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.ColHeadersVisible", this.DisplayLayout.Bands[0].ColHeadersVisible, _Variables.static_LayoutNamespace);
            // Indentation is unboxed straight to int, so unlike the spacings, a stored string or
            // long throws InvalidCastException.
            this.DisplayLayout.Bands[0].Indentation = (int)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Indentation", this.DisplayLayout.Bands[0].Indentation, _Variables.static_LayoutNamespace);

            // GRID APPEARANCE
            Infragistics.Win.Appearance o1 = new Infragistics.Win.Appearance();
            // Each appearance block builds a fresh Appearance rather than editing the grid's own.
            // It reads colours under the prefix plus .BackColor, .BackColor2, .ForeColor,
            // .BorderColor and .BorderColor2, passing the grid's current colour alongside each
            // key. Each colour cast needs a boxed Color.
            o1.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Appearance.BackColor", this.DisplayLayout.Appearance.BackColor, _Variables.static_LayoutNamespace);
            o1.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Appearance.BackColor2", this.DisplayLayout.Appearance.BackColor2, _Variables.static_LayoutNamespace); 
            o1.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Appearance.ForeColor", this.DisplayLayout.Appearance.ForeColor, _Variables.static_LayoutNamespace);
            o1.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Appearance.BorderColor", this.DisplayLayout.Appearance.BorderColor, _Variables.static_LayoutNamespace);
            o1.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Appearance.BorderColor2", this.DisplayLayout.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
            // SetFont receives the same prefix without a property suffix and takes the appearance
            // by ref. So the object assigned on the next line is whatever SetFont leaves in o1.
            private_clsLayout.SetFont(ref o1, "ctlGridDetails.DisplayLayout.Appearance", _Variables.static_LayoutNamespace);
            // Assigning the whole object replaces the layout appearance at once. Properties not
            // read here, such as gradient style or image, are not carried over from the previous
            // appearance.
            this.DisplayLayout.Appearance = o1;

            // CELL APPEARANCE
            Infragistics.Win.Appearance o2 = new Infragistics.Win.Appearance();
            // Cell colours are read from the override's CellAppearance, which the reset at the
            // start of the method has just cleared.
            o2.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.CellAppearance.BackColor", this.DisplayLayout.Override.CellAppearance.BackColor, _Variables.static_LayoutNamespace);
            o2.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.CellAppearance.BackColor2", this.DisplayLayout.Override.CellAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o2.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.CellAppearance.ForeColor", this.DisplayLayout.Override.CellAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o2.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.CellAppearance.BorderColor", this.DisplayLayout.Override.CellAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o2.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.CellAppearance.BorderColor2", this.DisplayLayout.Override.CellAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o2, "ctlGridDetails.DisplayLayout.Override.CellAppearance", _Variables.static_LayoutNamespace);
            // Replacing the override's CellAppearance does not touch the per-column CellAppearance
            // set by the InitializeLayout handler. The right alignment of formatted numeric
            // columns therefore stays in place.
            this.DisplayLayout.Override.CellAppearance = o2;

            // SELECTED CELL APPEARANCE
            Infragistics.Win.Appearance o3 = new Infragistics.Win.Appearance();
            // Selected-cell colours come from their own keys, separate from the plain cell keys
            // above, so each state can be styled on its own.
            o3.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedCellAppearance.BackColor", this.DisplayLayout.Override.SelectedCellAppearance.BackColor, _Variables.static_LayoutNamespace);
            o3.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedCellAppearance.BackColor2", this.DisplayLayout.Override.SelectedCellAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o3.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedCellAppearance.ForeColor", this.DisplayLayout.Override.SelectedCellAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o3.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedCellAppearance.BorderColor", this.DisplayLayout.Override.SelectedCellAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o3.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedCellAppearance.BorderColor2", this.DisplayLayout.Override.SelectedCellAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o3, "ctlGridDetails.DisplayLayout.Override.SelectedCellAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.SelectedCellAppearance = o3;

            // ACTIVE CELL APPEARANCE
            Infragistics.Win.Appearance o4 = new Infragistics.Win.Appearance();
            // The active-cell block repeats the same pattern under the ActiveCellAppearance
            // prefix. A missing or mistyped key here affects only the active cell's look.
            o4.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellAppearance.BackColor", this.DisplayLayout.Override.ActiveCellAppearance.BackColor, _Variables.static_LayoutNamespace);
            o4.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellAppearance.BackColor2", this.DisplayLayout.Override.ActiveCellAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o4.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellAppearance.ForeColor", this.DisplayLayout.Override.ActiveCellAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o4.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellAppearance.BorderColor", this.DisplayLayout.Override.ActiveCellAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o4.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellAppearance.BorderColor2", this.DisplayLayout.Override.ActiveCellAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o4, "ctlGridDetails.DisplayLayout.Override.ActiveCellAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.ActiveCellAppearance = o4;

            // EDIT CELL APPEARANCE
            Infragistics.Win.Appearance o5 = new Infragistics.Win.Appearance();
            // Edit-cell colours follow the same key rule under the EditCellAppearance prefix.
            o5.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.EditCellAppearance.BackColor", this.DisplayLayout.Override.EditCellAppearance.BackColor, _Variables.static_LayoutNamespace);
            o5.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.EditCellAppearance.BackColor2", this.DisplayLayout.Override.EditCellAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o5.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.EditCellAppearance.ForeColor", this.DisplayLayout.Override.EditCellAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o5.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.EditCellAppearance.BorderColor", this.DisplayLayout.Override.EditCellAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o5.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.EditCellAppearance.BorderColor2", this.DisplayLayout.Override.EditCellAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o5, "ctlGridDetails.DisplayLayout.Override.EditCellAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.EditCellAppearance = o5;

            // ROW APPEARANCE
            Infragistics.Win.Appearance o6 = new Infragistics.Win.Appearance();
            // Row, selected-row and active-row appearances follow in that order under their own
            // prefixes. Each is assigned only after SetFont has run on it.
            o6.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowAppearance.BackColor", this.DisplayLayout.Override.RowAppearance.BackColor, _Variables.static_LayoutNamespace);
            o6.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowAppearance.BackColor2", this.DisplayLayout.Override.RowAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o6.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowAppearance.ForeColor", this.DisplayLayout.Override.RowAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o6.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowAppearance.BorderColor", this.DisplayLayout.Override.RowAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o6.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowAppearance.BorderColor2", this.DisplayLayout.Override.RowAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o6, "ctlGridDetails.DisplayLayout.Override.RowAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.RowAppearance = o6;

            // SELECTED ROW APPEARANCE
            Infragistics.Win.Appearance o7 = new Infragistics.Win.Appearance();
            o7.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedRowAppearance.BackColor", this.DisplayLayout.Override.SelectedRowAppearance.BackColor, _Variables.static_LayoutNamespace);
            o7.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedRowAppearance.BackColor2", this.DisplayLayout.Override.SelectedRowAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o7.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedRowAppearance.ForeColor", this.DisplayLayout.Override.SelectedRowAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o7.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedRowAppearance.BorderColor", this.DisplayLayout.Override.SelectedRowAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o7.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.SelectedRowAppearance.BorderColor2", this.DisplayLayout.Override.SelectedRowAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o7, "ctlGridDetails.DisplayLayout.Override.SelectedRowAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.SelectedRowAppearance = o7;

            // ACTIVE ROW APPEARANCE
            Infragistics.Win.Appearance o8 = new Infragistics.Win.Appearance();
            o8.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveRowAppearance.BackColor", this.DisplayLayout.Override.ActiveRowAppearance.BackColor, _Variables.static_LayoutNamespace);
            o8.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveRowAppearance.BackColor2", this.DisplayLayout.Override.ActiveRowAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o8.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveRowAppearance.ForeColor", this.DisplayLayout.Override.ActiveRowAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o8.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveRowAppearance.BorderColor", this.DisplayLayout.Override.ActiveRowAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o8.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveRowAppearance.BorderColor2", this.DisplayLayout.Override.ActiveRowAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o8, "ctlGridDetails.DisplayLayout.Override.ActiveRowAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.ActiveRowAppearance = o8;

            // ROW SELECTOR APPEARANCE
            Infragistics.Win.Appearance o9 = new Infragistics.Win.Appearance();
            // The row selector appearances only show when input_WithRowSelectors turned the
            // selectors on in the InitializeLayout handler, but they are built either way.
            o9.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSelectorAppearance.BackColor", this.DisplayLayout.Override.RowSelectorAppearance.BackColor, _Variables.static_LayoutNamespace);
            o9.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSelectorAppearance.BackColor2", this.DisplayLayout.Override.RowSelectorAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o9.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSelectorAppearance.ForeColor", this.DisplayLayout.Override.RowSelectorAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o9.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSelectorAppearance.BorderColor", this.DisplayLayout.Override.RowSelectorAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o9.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.RowSelectorAppearance.BorderColor2", this.DisplayLayout.Override.RowSelectorAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o9, "ctlGridDetails.DisplayLayout.Override.RowSelectorAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.RowSelectorAppearance = o9;

            // ACTIVE CELL ROW SELECTOR APPEARANCE
            Infragistics.Win.Appearance o10 = new Infragistics.Win.Appearance();
            // This block is keyed under ActiveCellRowSelectorAppearance, separate from the plain
            // row selector keys above.
            o10.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor, _Variables.static_LayoutNamespace);
            o10.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor2", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o10.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellRowSelectorAppearance.ForeColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o10.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o10.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor2", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o10, "ctlGridDetails.DisplayLayout.Override.ActiveCellRowSelectorAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.ActiveCellRowSelectorAppearance = o10;

            // ADD ROW APPEARANCE
            Infragistics.Win.Appearance o11 = new Infragistics.Win.Appearance();
            // Add-row and add-row-cell appearances are built under separate prefixes, so the row
            // and its cells can be given different colours.
            o11.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowAppearance.BackColor", this.DisplayLayout.Override.AddRowAppearance.BackColor, _Variables.static_LayoutNamespace);
            o11.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowAppearance.BackColor2", this.DisplayLayout.Override.AddRowAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o11.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowAppearance.ForeColor", this.DisplayLayout.Override.AddRowAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o11.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowAppearance.BorderColor", this.DisplayLayout.Override.AddRowAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o11.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowAppearance.BorderColor2", this.DisplayLayout.Override.AddRowAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o11, "ctlGridDetails.DisplayLayout.Override.AddRowAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.AddRowAppearance = o11;

            // ADD ROW CELL APPEARANCE
            Infragistics.Win.Appearance o12 = new Infragistics.Win.Appearance();
            o12.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowCellAppearance.BackColor", this.DisplayLayout.Override.AddRowCellAppearance.BackColor, _Variables.static_LayoutNamespace);
            o12.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowCellAppearance.BackColor2", this.DisplayLayout.Override.AddRowCellAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o12.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowCellAppearance.ForeColor", this.DisplayLayout.Override.AddRowCellAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o12.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowCellAppearance.BorderColor", this.DisplayLayout.Override.AddRowCellAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o12.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.AddRowCellAppearance.BorderColor2", this.DisplayLayout.Override.AddRowCellAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o12, "ctlGridDetails.DisplayLayout.Override.AddRowCellAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.AddRowCellAppearance = o12;

            // TEMPLATE ADD ROW PROMPT APPEARANCE
            Infragistics.Win.Appearance o13 = new Infragistics.Win.Appearance();
            // The three template add-row blocks style the prompt, the row and its cells under
            // their own prefixes. Their spacing and border style were set earlier in this method.
            o13.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor, _Variables.static_LayoutNamespace);
            o13.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o13.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowPromptAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o13.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o13.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o13, "ctlGridDetails.DisplayLayout.Override.TemplateAddRowPromptAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.TemplateAddRowPromptAppearance = o13;

            // TEMPLATE ADD ROW APPEARANCE
            Infragistics.Win.Appearance o14 = new Infragistics.Win.Appearance();
            o14.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowAppearance.BackColor, _Variables.static_LayoutNamespace);
            o14.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o14.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o14.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o14.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o14, "ctlGridDetails.DisplayLayout.Override.TemplateAddRowAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.TemplateAddRowAppearance = o14;

            // TEMPLATE ADD ROW CELL APPEARANCE
            Infragistics.Win.Appearance o15 = new Infragistics.Win.Appearance();
            o15.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor, _Variables.static_LayoutNamespace);
            o15.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor2, _Variables.static_LayoutNamespace);
            o15.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowCellAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.ForeColor, _Variables.static_LayoutNamespace);
            o15.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor, _Variables.static_LayoutNamespace);
            o15.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref o15, "ctlGridDetails.DisplayLayout.Override.TemplateAddRowCellAppearance", _Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.TemplateAddRowCellAppearance = o15;

            // PULL DOWN APPEARANCE
            foreach (UltraGridColumn ugColumn in this.DisplayLayout.Bands[0].Columns)
            {
                // Only columns of band 0 that already have a value list are styled. A column given
                // a list later keeps its own look until SetLayout runs again.
                if (ugColumn.ValueList != null)
                {
                    // Every value list reads the same keys, which name no column, so all
                    // drop-downs in the band share one configured look. The current value passed
                    // in comes from the list's own appearance, which the override reset does not
                    // clear. A second SetLayout call therefore passes back the colours set by the
                    // first.
                    Infragistics.Win.Appearance o = new Infragistics.Win.Appearance();
                    // The cast requires the column's list to be an Infragistics.Win.ValueList. A
                    // column bound to another IValueList implementation throws
                    // InvalidCastException here.
                    o.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.ValueList.Appearance.BackColor", ((Infragistics.Win.ValueList)ugColumn.ValueList).Appearance.BackColor, _Variables.static_LayoutNamespace);
                    o.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.ValueList.Appearance.BackColor2", ((Infragistics.Win.ValueList)ugColumn.ValueList).Appearance.BackColor2, _Variables.static_LayoutNamespace);
                    o.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.ValueList.Appearance.ForeColor", ((Infragistics.Win.ValueList)ugColumn.ValueList).Appearance.ForeColor, _Variables.static_LayoutNamespace);
                    o.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.ValueList.Appearance.BorderColor", ((Infragistics.Win.ValueList)ugColumn.ValueList).Appearance.BorderColor, _Variables.static_LayoutNamespace);
                    o.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGridDetails.DisplayLayout.ValueList.Appearance.BorderColor2", ((Infragistics.Win.ValueList)ugColumn.ValueList).Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                    // As with the grid appearances, the list's appearance is replaced as a whole
                    // after SetFont, dropping any other settings it held.
                    private_clsLayout.SetFont(ref o, "ctlGridDetails.DisplayLayout.ValueList.Appearance", _Variables.static_LayoutNamespace);
                    ((Infragistics.Win.ValueList)ugColumn.ValueList).Appearance = o;
                }
            }
        }
    }
}
