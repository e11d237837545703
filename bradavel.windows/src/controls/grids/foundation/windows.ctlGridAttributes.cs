/*
 * Derives an Infragistics UltraGrid that styles itself when its layout is first built and sizes
 * each row as it is created. The InitializeLayout handler sets behaviour first: a translated
 * group-by prompt, single-row selection, Tab moving from cell to cell, row selectors and an
 * optional decimal format on band 0 columns. It then calls SetLayout, which resets the override
 * appearances and reads every spacing, border style, header flag, colour and font from the layout
 * store under keys that begin with "ctlGridAttributes.". The InitializeRow handler gives each
 * newly created row either a fixed height or a height capped against the grid's own height. The
 * public input_ fields are read only inside these handlers, so they must be set before the grid
 * builds its layout.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Data.SqlClient;
using bradavel;
using bradavel.languages.foundation;
using bradavel.windows;
using Infragistics.Win;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinMaskedEdit;
using Infragistics.Shared;
using Infragistics.Documents.Excel;
using Infragistics.Win.UltraWinSchedule;



namespace bradavel.windows.controls.grids.foundation
{
    /// <summary>
    /// UltraGrid subclass whose constructor wires up the two handlers below, and whose public
    /// SetLayout can be called again to re-apply the stored styling to the current layout.
    /// </summary>
    public class ctlGridAttributes : UltraGrid
    {
        //########################################################
        //########################################################Pre Input Vars

        public bool input_WithFormatDecimal = false;
        /// <summary>
        /// Text appended after the decimal point of the numeric format built in the layout handler.
        /// With "0000" each zero is a required digit, so 1234.5 shows as 1,234.5000 and 7 shows as
        /// 7.0000. Only used when input_WithFormatDecimal is true.
        /// </summary>
        public string input_DecimalPlaces = "0000";
        /// <summary>
        /// A fixed row height in pixels, applied to every newly initialized row. 0 means no fixed
        /// height, and only then is input_RowHeightAutoAdjust consulted.
        /// </summary>
        public int input_RowHeight = 0;
        /// <summary>
        /// When true and no fixed height is set, a new row taller than half the grid's height is
        /// shrunk to 40 percent of that height. See the InitializeRow handler for the arithmetic.
        /// </summary>
        public bool input_RowHeightAutoAdjust = true; 

        //######################################################## Pre Input Vars
        //########################################################


        //########################################################
        //########################################################Public Input Vars

        public bool input_WithRowSelectors = true;

        //######################################################## Public Input Vars
        //########################################################


        //########################################################
        //#########################################################var

        private clsLanguages private_clsLanguages = new clsLanguages();
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
        /// <summary>
        /// Layout store behind every GetLayout and SetFont call in SetLayout. Each call hands it a
        /// key, the property's current value and the layout namespace.
        /// </summary>
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

        //######################################################### Var
        //########################################################


        public ctlGridAttributes()
            : base()
        {
            // Removing the handler before adding it keeps it attached only once. Removing a
            // delegate that was never added does nothing, and delegates for the same method on the
            // same instance compare equal, so the removal matches.
            InitializeLayout -= new InitializeLayoutEventHandler(ctlGridAttributes_InitializeLayout);
            InitializeLayout += new InitializeLayoutEventHandler(ctlGridAttributes_InitializeLayout);

            // Same remove-then-add pattern, so a row is sized only once per InitializeRow event.
            InitializeRow -= new InitializeRowEventHandler(ctlGridAttributes_InitializeRow);
            InitializeRow += new InitializeRowEventHandler(ctlGridAttributes_InitializeRow);


        }//ctlGridAttributes

        /// <summary>
        /// Runs when the grid builds its layout, usually after a data source is bound. Behaviour
        /// settings are applied first and styling last, through SetLayout.
        /// </summary>
        private void ctlGridAttributes_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            
            // The prompt comes from the language lookup by key and language namespace, with the
            // English sentence passed as the third argument. The four leading spaces indent the
            // text inside the box. The box is hidden on the next line, so the prompt only appears
            // if other code shows the box.
            this.DisplayLayout.GroupByBox.Prompt = "    " + private_clsLanguages.GetText("global.GroupByBox.Prompt", bradavel.foundation._Variables.static_LanguageNamespace, "Drag a column header here to group by that column");
            this.DisplayLayout.GroupByBox.Hidden = true;

            // Only one row can be selected at a time, whether by clicking or by the row selector.
            this.DisplayLayout.Override.SelectTypeRow = SelectType.Single;

 
            // Tab moves to the next cell inside the grid rather than leaving the grid for the next
            // control.
            this.DisplayLayout.TabNavigation = TabNavigation.NextCell;

            // Read at layout time, so changing input_WithRowSelectors afterwards has no effect
            // until the layout is initialized again or the override is set directly.
            if (this.input_WithRowSelectors)
            {
                this.DisplayLayout.Override.RowSelectors = DefaultableBoolean.True;
            }
            else
            {
                this.DisplayLayout.Override.RowSelectors = DefaultableBoolean.False;
            }

            // Only columns of the first band are visited. Columns of child bands keep their
            // default format and alignment.
            foreach (UltraGridColumn clm in this.DisplayLayout.Bands[0].Columns)
            {
                // The flag is checked per column, so when it is false the loop leaves every column
                // untouched.
                if (this.input_WithFormatDecimal)
                {
                    // Matches on the full type name, so only decimal and double columns qualify.
                    // Float, integer and nullable types (whose name is System.Nullable`1[...]) are
                    // not formatted. The single | evaluates both comparisons, which here only
                    // costs one extra ToString.
                    if (clm.DataType.ToString() == "System.Decimal" | clm.DataType.ToString() == "System.Double")
                    {
                        // Columns[clm.Index] is the same column as clm. The resulting format
                        // "##,###,####.0000" is a .NET custom numeric format. Any comma between
                        // digit placeholders turns on culture grouping, so 1234567.891 shows as
                        // 1,234,567.8910 under a culture that groups in threes, whatever the comma
                        // positions in the pattern.
                        this.DisplayLayout.Bands[0].Columns[clm.Index].Format = "##,###,####." + this.input_DecimalPlaces;
                        // Right-aligns the formatted numbers so their decimal places line up down
                        // the column. This is set on the column's own CellAppearance, not on the
                        // override that SetLayout resets.
                        this.DisplayLayout.Bands[0].Columns[clm.Index].CellAppearance.TextHAlign = HAlign.Right;
                    }
                }
            }

            this.DisplayLayout.TabNavigation = TabNavigation.NextCell;

            // Applied last, so the stored layout values act on the layout as configured above.
            // SetLayout reads Bands[0] just as the loop above does.
            SetLayout();

        }//ctlGridAttributes_InitializeLayout

        /// <summary>
        /// Sizes rows as the grid creates them. Fixed height takes priority; otherwise oversized
        /// rows are capped relative to the control's current Height.
        /// </summary>
        private void ctlGridAttributes_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            // ReInitialize is true when the grid raises the event again for a row it already
            // initialized, so the height logic runs only once per row and later refreshes keep
            // whatever height the row has then.
            if (!e.ReInitialize) {

                // A non-zero fixed height wins outright. Auto adjust is not consulted in that
                // case.
                if (this.input_RowHeight != 0)
                {
                    // Every new row gets exactly input_RowHeight pixels, whatever its content.
                    e.Row.Height = this.input_RowHeight;
                }
                else
                {
                    // Auto adjust is considered only when no fixed height is set.
                    if (this.input_RowHeightAutoAdjust)
                    {
                        // The threshold is Height minus 50 percent of Height, i.e. half the grid
                        // height, computed in decimal so the division does not truncate.
                        // Convert.ToInt32 then rounds to even. For Height 300 the threshold is
                        // 150. For Height 301 it is 150.5, which rounds to 150. A row exactly at
                        // the threshold is left alone. When Height is 0 the threshold is 0, so any
                        // positive row height triggers the cap.
                        if (e.Row.Height> Convert.ToInt32(Convert.ToDecimal(this.Height) - Convert.ToDecimal(this.Height) / 100 * 50))
                        {
                            // Sets the row to 40 percent of the grid height, below the half-height
                            // threshold. For Height 300 this is 300 - 180 = 120. For Height 301 it
                            // is 301 - 180.6 = 120.4, which rounds to 120. For Height 0 the target
                            // is also 0.
                            e.Row.Height = Convert.ToInt32(Convert.ToDecimal(this.Height) - Convert.ToDecimal(this.Height) / 100 * 60);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Public so callers can re-apply stored styling at any time. Each block reads values for
        /// one part of the layout and assigns them, and the later blocks replace whole Appearance
        /// objects. It uses Bands[0], so the layout needs at least one band when it is called.
        /// </summary>
        public void SetLayout()
        {


            //This must be the first step, else the color, .. is overwrited//###start

            this.DisplayLayout.Override.ResetAppearances();

            //This must be the first step, else the color, .. is overwrited//###end


            this.DisplayLayout.Override.RowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSpacingBefore", this.DisplayLayout.Override.RowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace).ToString());
            // Each spacing value goes through GetLayout, then ToString, then int.Parse. The store
            // may therefore return any object whose text is an integer, but a non-integer text
            // throws FormatException and stops SetLayout before the remaining settings are
            // applied.
            this.DisplayLayout.Override.RowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSpacingAfter", this.DisplayLayout.Override.RowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace).ToString());


            // Cell spacing and padding use the same parse-through-text pattern and keys that
            // mirror the property path.
            this.DisplayLayout.Override.CellSpacing = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.CellSpacing", this.DisplayLayout.Override.CellSpacing, bradavel.windows._Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.CellPadding = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.CellPadding", this.DisplayLayout.Override.CellPadding, bradavel.windows._Variables.static_LayoutNamespace).ToString());


            // Spacing around the template add-row, read and parsed like the row spacing above.
            this.DisplayLayout.Override.TemplateAddRowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowSpacingBefore", this.DisplayLayout.Override.TemplateAddRowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.TemplateAddRowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowSpacingAfter", this.DisplayLayout.Override.TemplateAddRowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace).ToString());


            // Spacing around the filter row, same pattern.
            this.DisplayLayout.Override.FilterRowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.FilterRowSpacingBefore", this.DisplayLayout.Override.FilterRowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.FilterRowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.FilterRowSpacingAfter", this.DisplayLayout.Override.FilterRowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace).ToString());


            // Spacing around group-by rows. These only matter once rows are grouped, which needs
            // the group-by box or code to group columns.
            this.DisplayLayout.Override.GroupByRowSpacingBefore = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.GroupByRowSpacingBefore", this.DisplayLayout.Override.GroupByRowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace).ToString());
            this.DisplayLayout.Override.GroupByRowSpacingAfter = int.Parse(private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.GroupByRowSpacingAfter", this.DisplayLayout.Override.GroupByRowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace).ToString());



            // Unlike the spacing values, border styles are unboxed directly. The returned object
            // must be a boxed UIElementBorderStyle or its underlying int, otherwise the cast
            // throws InvalidCastException.
            this.DisplayLayout.BorderStyle = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.BorderStyle", this.DisplayLayout.BorderStyle, bradavel.windows._Variables.static_LayoutNamespace);


            // Header and row selector header styles are enums unboxed the same way, so the store
            // must return the matching enum type or its underlying int.
            this.DisplayLayout.Override.RowSelectorHeaderStyle = (RowSelectorHeaderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSelectorHeaderStyle", this.DisplayLayout.Override.RowSelectorHeaderStyle, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.HeaderStyle = (HeaderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.HeaderStyle", this.DisplayLayout.Override.HeaderStyle, bradavel.windows._Variables.static_LayoutNamespace);

            // Cell border style for ordinary data cells. Every border style from here through the
            // template add-row follows the direct unboxing rule noted above.
            this.DisplayLayout.Override.BorderStyleCell = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleCell", this.DisplayLayout.Override.BorderStyleCell, bradavel.windows._Variables.static_LayoutNamespace);
            // Border styles for the filter row cells and their operator part.
            this.DisplayLayout.Override.BorderStyleFilterCell = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleFilterCell", this.DisplayLayout.Override.BorderStyleFilterCell, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleFilterOperator = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleFilterOperator", this.DisplayLayout.Override.BorderStyleFilterOperator, bradavel.windows._Variables.static_LayoutNamespace);
            // Border style for the filter row as a whole.
            this.DisplayLayout.Override.BorderStyleFilterRow = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleFilterRow", this.DisplayLayout.Override.BorderStyleFilterRow, bradavel.windows._Variables.static_LayoutNamespace);
            // Border styles for column headers and data rows.
            this.DisplayLayout.Override.BorderStyleHeader = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleHeader", this.DisplayLayout.Override.BorderStyleHeader, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleRow = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleRow", this.DisplayLayout.Override.BorderStyleRow, bradavel.windows._Variables.static_LayoutNamespace);
            // Border styles for row selectors and for the separator between special rows and data
            // rows.
            this.DisplayLayout.Override.BorderStyleRowSelector = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleRowSelector", this.DisplayLayout.Override.BorderStyleRowSelector, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSpecialRowSeparator = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleSpecialRowSeparator", this.DisplayLayout.Override.BorderStyleSpecialRowSeparator, bradavel.windows._Variables.static_LayoutNamespace);
            // Border styles for the summary footer, its caption and summary values. These show
            // only when the grid has summaries.
            this.DisplayLayout.Override.BorderStyleSummaryFooter = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleSummaryFooter", this.DisplayLayout.Override.BorderStyleSummaryFooter, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryFooterCaption = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleSummaryFooterCaption", this.DisplayLayout.Override.BorderStyleSummaryFooterCaption, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryValue = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleSummaryValue", this.DisplayLayout.Override.BorderStyleSummaryValue, bradavel.windows._Variables.static_LayoutNamespace);
            // Border style for the template add-row, which shows only when the add-row feature is
            // enabled elsewhere.
            this.DisplayLayout.Override.BorderStyleTemplateAddRow = (UIElementBorderStyle)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.BorderStyleTemplateAddRow", this.DisplayLayout.Override.BorderStyleTemplateAddRow, bradavel.windows._Variables.static_LayoutNamespace);

            // The key omits "Bands[0]" although the value is applied to the first band only. The
            // returned object must be a boxed bool, otherwise the cast throws.
            this.DisplayLayout.Bands[0].HeaderVisible = (bool)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.HeaderVisible", this.DisplayLayout.Bands[0].HeaderVisible, bradavel.windows._Variables.static_LayoutNamespace);
            // Column header visibility for band 0, unboxed as bool, with a key that again omits
            // the band segment.
            this.DisplayLayout.Bands[0].ColHeadersVisible = (bool)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.ColHeadersVisible", this.DisplayLayout.Bands[0].ColHeadersVisible, bradavel.windows._Variables.static_LayoutNamespace);
            // Unboxed as int, so the store must return a boxed Int32. A boxed long, decimal or
            // string throws InvalidCastException.
            this.DisplayLayout.Bands[0].Indentation = (int)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Indentation", this.DisplayLayout.Bands[0].Indentation, bradavel.windows._Variables.static_LayoutNamespace);


            //Appearance - start


            Infragistics.Win.Appearance lcl_objAppearance = new Infragistics.Win.Appearance();

            // A fresh Appearance is filled and then assigned, rather than editing the existing
            // one. Each colour read passes the grid-level appearance's current colour alongside
            // its key.
            lcl_objAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.BackColor", this.DisplayLayout.Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.BackColor2", this.DisplayLayout.Appearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.ForeColor", this.DisplayLayout.Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.BorderColor", this.DisplayLayout.Appearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Appearance.BorderColor2", this.DisplayLayout.Appearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // SetFont receives the variable by ref and reads font settings under the given key
            // prefix. It can alter or replace the object, and the assignment below uses whatever
            // the variable holds afterwards.
            private_clsLayout.SetFont(ref lcl_objAppearance, "ctlGridAttributes.DisplayLayout.Appearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the grid-level appearance object, which forms the base that more specific
            // appearances override.
            this.DisplayLayout.Appearance = lcl_objAppearance;

            //Appearance - end



            //Appearance - start


            Infragistics.Win.Appearance objAppearance = new Infragistics.Win.Appearance();



            // Cell appearance block. The keys follow the pattern prefix plus property name, so
            // every colour of every appearance can be set independently in the layout store.
            objAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.CellAppearance.BackColor", this.DisplayLayout.Override.CellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.CellAppearance.BackColor2", this.DisplayLayout.Override.CellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.CellAppearance.ForeColor", this.DisplayLayout.Override.CellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.CellAppearance.BorderColor", this.DisplayLayout.Override.CellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.CellAppearance.BorderColor2", this.DisplayLayout.Override.CellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font settings for ordinary cells are read under the CellAppearance prefix.
            private_clsLayout.SetFont(ref objAppearance, "ctlGridAttributes.DisplayLayout.Override.CellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
            // Vertical centring is set after SetFont and is not read from the store, so the layout
            // store cannot change it for cells.
            objAppearance.TextVAlign = VAlign.Middle;

            // Assigned to the override, so it applies to cells of every band unless a band or
            // column overrides it.
            this.DisplayLayout.Override.CellAppearance = objAppearance;


            Infragistics.Win.Appearance objAppearance1 = new Infragistics.Win.Appearance();

            // Selected cell colours. These apply to cells picked with the mouse or keyboard and
            // take precedence over the plain cell appearance while selected.
            objAppearance1.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedCellAppearance.BackColor", this.DisplayLayout.Override.SelectedCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance1.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedCellAppearance.BackColor2", this.DisplayLayout.Override.SelectedCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance1.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedCellAppearance.ForeColor", this.DisplayLayout.Override.SelectedCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance1.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedCellAppearance.BorderColor", this.DisplayLayout.Override.SelectedCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance1.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedCellAppearance.BorderColor2", this.DisplayLayout.Override.SelectedCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for selected cells. TextVAlign is again fixed to Middle after it so selected
            // text stays centred like normal cells.
            private_clsLayout.SetFont(ref objAppearance1, "ctlGridAttributes.DisplayLayout.Override.SelectedCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance1.TextVAlign = VAlign.Middle;
                

            // Replaces the selected cell appearance on the override.
            this.DisplayLayout.Override.SelectedCellAppearance = objAppearance1;


            Infragistics.Win.Appearance objAppearance2 = new Infragistics.Win.Appearance();

            // Active cell colours, used for the one cell that has focus.
            objAppearance2.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellAppearance.BackColor", this.DisplayLayout.Override.ActiveCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance2.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellAppearance.BackColor2", this.DisplayLayout.Override.ActiveCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance2.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellAppearance.ForeColor", this.DisplayLayout.Override.ActiveCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance2.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellAppearance.BorderColor", this.DisplayLayout.Override.ActiveCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance2.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellAppearance.BorderColor2", this.DisplayLayout.Override.ActiveCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the active cell, followed by the same fixed vertical centring.
            private_clsLayout.SetFont(ref objAppearance2, "ctlGridAttributes.DisplayLayout.Override.ActiveCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
            objAppearance2.TextVAlign = VAlign.Middle;
                

            // Replaces the active cell appearance on the override.
            this.DisplayLayout.Override.ActiveCellAppearance = objAppearance2;

            Infragistics.Win.Appearance objAppearanceEditCell = new Infragistics.Win.Appearance();

            // Edit cell colours, used while a cell is in edit mode. Without them, editing would
            // fall back to the active or plain cell styling.
            objAppearanceEditCell.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.EditCellAppearance.BackColor", this.DisplayLayout.Override.EditCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearanceEditCell.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.EditCellAppearance.BackColor2", this.DisplayLayout.Override.EditCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearanceEditCell.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.EditCellAppearance.ForeColor", this.DisplayLayout.Override.EditCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearanceEditCell.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.EditCellAppearance.BorderColor", this.DisplayLayout.Override.EditCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAppearanceEditCell.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.EditCellAppearance.BorderColor2", this.DisplayLayout.Override.EditCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for cells in edit mode. The vertical centring that follows keeps text from
            // shifting when editing starts.
            private_clsLayout.SetFont(ref objAppearanceEditCell, "ctlGridAttributes.DisplayLayout.Override.EditCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
            objAppearanceEditCell.TextVAlign = VAlign.Middle;


            // Replaces the edit cell appearance on the override.
            this.DisplayLayout.Override.EditCellAppearance = objAppearanceEditCell;

            //Appearance - end

            //Appearance - start


            Infragistics.Win.Appearance lcl_objRowAppearance = new Infragistics.Win.Appearance();


            // Row-level colours. Unlike the cell blocks, the row and row selector appearances from
            // here on get no fixed TextVAlign.
            lcl_objRowAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowAppearance.BackColor", this.DisplayLayout.Override.RowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objRowAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowAppearance.BackColor2", this.DisplayLayout.Override.RowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objRowAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowAppearance.ForeColor", this.DisplayLayout.Override.RowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objRowAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowAppearance.BorderColor", this.DisplayLayout.Override.RowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objRowAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowAppearance.BorderColor2", this.DisplayLayout.Override.RowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for whole data rows, read under the RowAppearance prefix.
            private_clsLayout.SetFont(ref lcl_objRowAppearance, "ctlGridAttributes.DisplayLayout.Override.RowAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the row appearance on the override, applying to data rows of every band.
            this.DisplayLayout.Override.RowAppearance = lcl_objRowAppearance;


            Infragistics.Win.Appearance lcl_objSelectedRowAppearance = new Infragistics.Win.Appearance();

            // Colours for selected rows. With single-row selection set in the layout handler, at
            // most one row shows them at a time.
            lcl_objSelectedRowAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedRowAppearance.BackColor", this.DisplayLayout.Override.SelectedRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objSelectedRowAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedRowAppearance.BackColor2", this.DisplayLayout.Override.SelectedRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objSelectedRowAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedRowAppearance.ForeColor", this.DisplayLayout.Override.SelectedRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objSelectedRowAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedRowAppearance.BorderColor", this.DisplayLayout.Override.SelectedRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            lcl_objSelectedRowAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.SelectedRowAppearance.BorderColor2", this.DisplayLayout.Override.SelectedRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the selected row.
            private_clsLayout.SetFont(ref lcl_objSelectedRowAppearance, "ctlGridAttributes.DisplayLayout.Override.SelectedRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the selected row appearance on the override.
            this.DisplayLayout.Override.SelectedRowAppearance = lcl_objSelectedRowAppearance;

            //Appearance - end


            //Appearance - start


            Infragistics.Win.Appearance objActiveRowAppearance = new Infragistics.Win.Appearance();


            // Colours for the active row, the row containing the focused cell.
            objActiveRowAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveRowAppearance.BackColor", this.DisplayLayout.Override.ActiveRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveRowAppearance.BackColor2", this.DisplayLayout.Override.ActiveRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveRowAppearance.ForeColor", this.DisplayLayout.Override.ActiveRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveRowAppearance.BorderColor", this.DisplayLayout.Override.ActiveRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveRowAppearance.BorderColor2", this.DisplayLayout.Override.ActiveRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the active row.
            private_clsLayout.SetFont(ref objActiveRowAppearance, "ctlGridAttributes.DisplayLayout.Override.ActiveRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the active row appearance on the override.
            this.DisplayLayout.Override.ActiveRowAppearance = objActiveRowAppearance;


            Infragistics.Win.Appearance objRowSelectorAppearance = new Infragistics.Win.Appearance();

            // Row selector colours. They are visible only when input_WithRowSelectors left row
            // selectors on.
            objRowSelectorAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSelectorAppearance.BackColor", this.DisplayLayout.Override.RowSelectorAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objRowSelectorAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSelectorAppearance.BackColor2", this.DisplayLayout.Override.RowSelectorAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objRowSelectorAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSelectorAppearance.ForeColor", this.DisplayLayout.Override.RowSelectorAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objRowSelectorAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSelectorAppearance.BorderColor", this.DisplayLayout.Override.RowSelectorAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objRowSelectorAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.RowSelectorAppearance.BorderColor2", this.DisplayLayout.Override.RowSelectorAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the row selector column.
            private_clsLayout.SetFont(ref objRowSelectorAppearance, "ctlGridAttributes.DisplayLayout.Override.RowSelectorAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the row selector appearance on the override.
            this.DisplayLayout.Override.RowSelectorAppearance = objRowSelectorAppearance;


            Infragistics.Win.Appearance objActiveRowRowSelectorAppearance = new Infragistics.Win.Appearance();

            // The local variable's name mentions ActiveRow, but both the keys and the target
            // property are ActiveCellRowSelectorAppearance, the selector of the row holding the
            // active cell.
            objActiveRowRowSelectorAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowRowSelectorAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor2", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowRowSelectorAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellRowSelectorAppearance.ForeColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowRowSelectorAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objActiveRowRowSelectorAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor2", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for that selector, read under the ActiveCellRowSelectorAppearance prefix.
            private_clsLayout.SetFont(ref objActiveRowRowSelectorAppearance, "ctlGridAttributes.DisplayLayout.Override.ActiveCellRowSelectorAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the active cell row selector appearance on the override.
            this.DisplayLayout.Override.ActiveCellRowSelectorAppearance = objActiveRowRowSelectorAppearance;

            Infragistics.Win.Appearance objAddRowAppearance = new Infragistics.Win.Appearance();

            // Colours for a row that is being added.
            objAddRowAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowAppearance.BackColor", this.DisplayLayout.Override.AddRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowAppearance.BackColor2", this.DisplayLayout.Override.AddRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowAppearance.ForeColor", this.DisplayLayout.Override.AddRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowAppearance.BorderColor", this.DisplayLayout.Override.AddRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowAppearance.BorderColor2", this.DisplayLayout.Override.AddRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for rows being added.
            private_clsLayout.SetFont(ref objAddRowAppearance, "ctlGridAttributes.DisplayLayout.Override.AddRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the add-row appearance on the override.
            this.DisplayLayout.Override.AddRowAppearance = objAddRowAppearance;

            Infragistics.Win.Appearance objAddRowCellAppearance = new Infragistics.Win.Appearance();

            // Cell-level colours for a row being added. These sit on top of the add-row appearance
            // above.
            objAddRowCellAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowCellAppearance.BackColor", this.DisplayLayout.Override.AddRowCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowCellAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowCellAppearance.BackColor2", this.DisplayLayout.Override.AddRowCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowCellAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowCellAppearance.ForeColor", this.DisplayLayout.Override.AddRowCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowCellAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowCellAppearance.BorderColor", this.DisplayLayout.Override.AddRowCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objAddRowCellAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.AddRowCellAppearance.BorderColor2", this.DisplayLayout.Override.AddRowCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the cells of rows being added.
            private_clsLayout.SetFont(ref objAddRowCellAppearance, "ctlGridAttributes.DisplayLayout.Override.AddRowCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the add-row cell appearance on the override.
            this.DisplayLayout.Override.AddRowCellAppearance = objAddRowCellAppearance;

            Infragistics.Win.Appearance objTemplateAddRowPromptAppearance = new Infragistics.Win.Appearance();

            // Colours for the prompt text of the template add-row.
            objTemplateAddRowPromptAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowPromptAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowPromptAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowPromptAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowPromptAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowPromptAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the template add-row prompt.
            private_clsLayout.SetFont(ref objTemplateAddRowPromptAppearance, "ctlGridAttributes.DisplayLayout.Override.TemplateAddRowPromptAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the template add-row prompt appearance on the override.
            this.DisplayLayout.Override.TemplateAddRowPromptAppearance = objTemplateAddRowPromptAppearance;

            Infragistics.Win.Appearance objTemplateAddRowAppearance = new Infragistics.Win.Appearance();

            // Colours for the template add-row itself. Like the prompt, they show only when the
            // grid offers a template add-row.
            objTemplateAddRowAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the template add-row.
            private_clsLayout.SetFont(ref objTemplateAddRowAppearance, "ctlGridAttributes.DisplayLayout.Override.TemplateAddRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the template add-row appearance on the override.
            this.DisplayLayout.Override.TemplateAddRowAppearance = objTemplateAddRowAppearance;

            Infragistics.Win.Appearance objTemplateAddRowCellAppearance = new Infragistics.Win.Appearance();

            // Cell-level colours for the template add-row.
            objTemplateAddRowCellAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowCellAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowCellAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowCellAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowCellAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            objTemplateAddRowCellAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // Font for the template add-row cells.
            private_clsLayout.SetFont(ref objTemplateAddRowCellAppearance, "ctlGridAttributes.DisplayLayout.Override.TemplateAddRowCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);

            // Replaces the template add-row cell appearance on the override.
            this.DisplayLayout.Override.TemplateAddRowCellAppearance = objTemplateAddRowCellAppearance;
            
                      
 

            // Value lists hang off columns rather than the override, so they are styled column by
            // column and only in the first band.
            foreach (UltraGridColumn lcl_clmColumn in this.DisplayLayout.Bands[0].Columns)
            {
                // Columns without a value list are skipped.
                if (lcl_clmColumn.ValueList != null)
                {

                    // The direct cast succeeds only for an Infragistics ValueList. Any other
                    // IValueList implementation throws InvalidCastException here and ends
                    // SetLayout.
                    Infragistics.Win.ValueList lcl_valueList = ((Infragistics.Win.ValueList)lcl_clmColumn.ValueList);

                    Infragistics.Win.Appearance lcl_objValueListAppearance = new Infragistics.Win.Appearance();


                    // Every value list reads the same keys, so all value lists in the band get
                    // identical colours, each defaulting from its own current appearance.
                    lcl_objValueListAppearance.BackColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.ValueList.Appearance.BackColor", lcl_valueList.Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                    lcl_objValueListAppearance.BackColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.ValueList.Appearance.BackColor2", lcl_valueList.Appearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                    lcl_objValueListAppearance.ForeColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.ValueList.Appearance.ForeColor", lcl_valueList.Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    lcl_objValueListAppearance.BorderColor = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.ValueList.Appearance.BorderColor", lcl_valueList.Appearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                    lcl_objValueListAppearance.BorderColor2 = (Color)private_clsLayout.GetLayout("ctlGridAttributes.DisplayLayout.ValueList.Appearance.BorderColor2", lcl_valueList.Appearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                    // Fonts are likewise shared through one key prefix for all value lists.
                    private_clsLayout.SetFont(ref lcl_objValueListAppearance, "ctlGridAttributes.DisplayLayout.ValueList.Appearance", bradavel.windows._Variables.static_LayoutNamespace);

                    // Each value list gets its own new Appearance object. A list shared by several
                    // columns is restyled once per column, with the same result each time.
                    lcl_valueList.Appearance = lcl_objValueListAppearance;


                }
            }


            //Appearance - end



        }//SetLayout
    }
}
