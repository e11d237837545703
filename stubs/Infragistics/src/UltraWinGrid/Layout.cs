// Stand-in for Infragistics UltraWinGrid layout settings (UltraGridLayout, UltraGridOverride, GroupByBox, AddNewBox); the grid maps them onto its DataGridView.
using System;

namespace Infragistics.Win.UltraWinGrid
{
    public class UltraGridOverride
    {
        private readonly Action changed;
        private readonly AppearanceSet appearances;
        private AllowAddNew allowAddNew;
        private DefaultableBoolean allowDelete, allowUpdate, rowSelectors;
        private CellClickAction cellClickAction;
        private HeaderClickAction headerClickAction;
        private HeaderStyle headerStyle;
        private RowSizing rowSizing;
        private SelectType selectTypeRow;

        internal UltraGridOverride(Action changed)
        {
            this.changed = changed ?? (() => { });
            appearances = new AppearanceSet(this.changed);
        }

        internal Appearance Peek(string name) { return appearances.Peek(name); }

        /// <summary>Drops every appearance set on this override.</summary>
        public void ResetAppearances()
        {
            foreach (string name in new[] { "ActiveCellAppearance", "ActiveCellColumnHeaderAppearance", "ActiveCellRowSelectorAppearance", "ActiveRowAppearance", "AddRowAppearance", "AddRowCellAppearance", "CardAreaAppearance", "CellAppearance", "EditCellAppearance", "FilterCellAppearance", "FilterClearButtonAppearance", "FilterRowAppearance", "FilterRowSelectorAppearance", "FixedHeaderAppearance", "GroupByRowAppearance", "GroupByRowConnectorAppearance", "HeaderAppearance", "RowAlternateAppearance", "RowAppearance", "RowSelectorAppearance", "SelectedCellAppearance", "SelectedRowAppearance", "TemplateAddRowAppearance", "TemplateAddRowCellAppearance", "TemplateAddRowPromptAppearance" })
                appearances.Set(name, null);
        }

        public AllowAddNew AllowAddNew { get { return allowAddNew; } set { allowAddNew = value; changed(); } }
        public DefaultableBoolean AllowDelete { get { return allowDelete; } set { allowDelete = value; changed(); } }
        public DefaultableBoolean AllowUpdate { get { return allowUpdate; } set { allowUpdate = value; changed(); } }
        public DefaultableBoolean RowSelectors { get { return rowSelectors; } set { rowSelectors = value; changed(); } }
        public CellClickAction CellClickAction { get { return cellClickAction; } set { cellClickAction = value; changed(); } }
        public HeaderClickAction HeaderClickAction { get { return headerClickAction; } set { headerClickAction = value; changed(); } }
        public HeaderStyle HeaderStyle { get { return headerStyle; } set { headerStyle = value; changed(); } }
        public RowSizing RowSizing { get { return rowSizing; } set { rowSizing = value; changed(); } }
        public SelectType SelectTypeRow { get { return selectTypeRow; } set { selectTypeRow = value; changed(); } }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public AllowRowSummaries AllowRowSummaries { get; set; }
        public FilterUIType FilterUIType { get; set; }
        public GroupBySummaryDisplayStyle GroupBySummaryDisplayStyle { get; set; }
        public RowSelectorHeaderStyle RowSelectorHeaderStyle { get; set; }
        public SummaryDisplayAreas SummaryDisplayArea { get; set; }

        public Appearance ActiveCellAppearance { get { return appearances.Get("ActiveCellAppearance"); } set { appearances.Set("ActiveCellAppearance", value); } }
        public Appearance ActiveCellColumnHeaderAppearance { get { return appearances.Get("ActiveCellColumnHeaderAppearance"); } set { appearances.Set("ActiveCellColumnHeaderAppearance", value); } }
        public Appearance ActiveCellRowSelectorAppearance { get { return appearances.Get("ActiveCellRowSelectorAppearance"); } set { appearances.Set("ActiveCellRowSelectorAppearance", value); } }
        public Appearance ActiveRowAppearance { get { return appearances.Get("ActiveRowAppearance"); } set { appearances.Set("ActiveRowAppearance", value); } }
        public Appearance AddRowAppearance { get { return appearances.Get("AddRowAppearance"); } set { appearances.Set("AddRowAppearance", value); } }
        public Appearance AddRowCellAppearance { get { return appearances.Get("AddRowCellAppearance"); } set { appearances.Set("AddRowCellAppearance", value); } }
        public Appearance CardAreaAppearance { get { return appearances.Get("CardAreaAppearance"); } set { appearances.Set("CardAreaAppearance", value); } }
        public Appearance CellAppearance { get { return appearances.Get("CellAppearance"); } set { appearances.Set("CellAppearance", value); } }
        public Appearance EditCellAppearance { get { return appearances.Get("EditCellAppearance"); } set { appearances.Set("EditCellAppearance", value); } }
        public Appearance FilterCellAppearance { get { return appearances.Get("FilterCellAppearance"); } set { appearances.Set("FilterCellAppearance", value); } }
        public Appearance FilterClearButtonAppearance { get { return appearances.Get("FilterClearButtonAppearance"); } set { appearances.Set("FilterClearButtonAppearance", value); } }
        public Appearance FilterRowAppearance { get { return appearances.Get("FilterRowAppearance"); } set { appearances.Set("FilterRowAppearance", value); } }
        public Appearance FilterRowSelectorAppearance { get { return appearances.Get("FilterRowSelectorAppearance"); } set { appearances.Set("FilterRowSelectorAppearance", value); } }
        public Appearance FixedHeaderAppearance { get { return appearances.Get("FixedHeaderAppearance"); } set { appearances.Set("FixedHeaderAppearance", value); } }
        public Appearance GroupByRowAppearance { get { return appearances.Get("GroupByRowAppearance"); } set { appearances.Set("GroupByRowAppearance", value); } }
        public Appearance GroupByRowConnectorAppearance { get { return appearances.Get("GroupByRowConnectorAppearance"); } set { appearances.Set("GroupByRowConnectorAppearance", value); } }
        public Appearance HeaderAppearance { get { return appearances.Get("HeaderAppearance"); } set { appearances.Set("HeaderAppearance", value); } }
        public Appearance RowAlternateAppearance { get { return appearances.Get("RowAlternateAppearance"); } set { appearances.Set("RowAlternateAppearance", value); } }
        public Appearance RowAppearance { get { return appearances.Get("RowAppearance"); } set { appearances.Set("RowAppearance", value); } }
        public Appearance RowSelectorAppearance { get { return appearances.Get("RowSelectorAppearance"); } set { appearances.Set("RowSelectorAppearance", value); } }
        public Appearance SelectedCellAppearance { get { return appearances.Get("SelectedCellAppearance"); } set { appearances.Set("SelectedCellAppearance", value); } }
        public Appearance SelectedRowAppearance { get { return appearances.Get("SelectedRowAppearance"); } set { appearances.Set("SelectedRowAppearance", value); } }
        public Appearance TemplateAddRowAppearance { get { return appearances.Get("TemplateAddRowAppearance"); } set { appearances.Set("TemplateAddRowAppearance", value); } }
        public Appearance TemplateAddRowCellAppearance { get { return appearances.Get("TemplateAddRowCellAppearance"); } set { appearances.Set("TemplateAddRowCellAppearance", value); } }
        public Appearance TemplateAddRowPromptAppearance { get { return appearances.Get("TemplateAddRowPromptAppearance"); } set { appearances.Set("TemplateAddRowPromptAppearance", value); } }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleFilterCell { get; set; }
        public UIElementBorderStyle BorderStyleFilterOperator { get; set; }
        public UIElementBorderStyle BorderStyleFilterRow { get; set; }
        public UIElementBorderStyle BorderStyleHeader { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public UIElementBorderStyle BorderStyleRowSelector { get; set; }
        public UIElementBorderStyle BorderStyleSpecialRowSeparator { get; set; }
        public UIElementBorderStyle BorderStyleSummaryFooter { get; set; }
        public UIElementBorderStyle BorderStyleSummaryFooterCaption { get; set; }
        public UIElementBorderStyle BorderStyleSummaryValue { get; set; }
        public UIElementBorderStyle BorderStyleTemplateAddRow { get; set; }
        public int CellPadding { get; set; }
        public int CellSpacing { get; set; }
        public int FilterRowSpacingAfter { get; set; }
        public int FilterRowSpacingBefore { get; set; }
        public int GroupByRowSpacingAfter { get; set; }
        public int GroupByRowSpacingBefore { get; set; }
        public int RowSpacingAfter { get; set; }
        public int RowSpacingBefore { get; set; }
        public int TemplateAddRowSpacingAfter { get; set; }
        public int TemplateAddRowSpacingBefore { get; set; }
    }

    public class GroupByBox
    {
        private Appearance appearance, bandLabelAppearance, promptAppearance;

        internal GroupByBox() { }

        /// <summary>The grid does not group rows; the box is never shown.</summary>
        public bool Hidden { get; set; }
        public string Prompt { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public Appearance Appearance { get { return appearance ?? (appearance = new Appearance()); } set { appearance = value; } }
        public Appearance BandLabelAppearance { get { return bandLabelAppearance ?? (bandLabelAppearance = new Appearance()); } set { bandLabelAppearance = value; } }
        public Appearance PromptAppearance { get { return promptAppearance ?? (promptAppearance = new Appearance()); } set { promptAppearance = value; } }
    }

    public class AddNewBox
    {
        internal AddNewBox() { }

        /// <summary>New rows are always entered in the grid's add row; the box itself is not drawn.</summary>
        public bool Hidden { get; set; }
    }

    public class UltraGridLayout
    {
        private readonly UltraGrid grid;
        private readonly AppearanceSet appearances;
        private UIElementBorderStyle borderStyle;
        private DefaultableBoolean captionVisible;
        private AutoFitStyle autoFitStyle;
        private UIElement uiElement;

        internal UltraGridLayout(UltraGrid grid)
        {
            this.grid = grid;
            Action changed = () => grid.LayoutChanged();
            appearances = new AppearanceSet(changed);
            Override = new UltraGridOverride(changed);
            Bands = new BandsCollection(grid);
            GroupByBox = new GroupByBox();
            AddNewBox = new AddNewBox();
        }

        internal UltraGrid Grid { get { return grid; } }

        public BandsCollection Bands { get; private set; }
        public UltraGridOverride Override { get; private set; }
        public GroupByBox GroupByBox { get; private set; }
        public AddNewBox AddNewBox { get; private set; }

        public Appearance Appearance { get { return appearances.Get("Appearance"); } set { appearances.Set("Appearance", value); } }
        internal Appearance PeekAppearance { get { return appearances.Peek("Appearance"); } }

        public UIElementBorderStyle BorderStyle { get { return borderStyle; } set { borderStyle = value; grid.LayoutChanged(); } }
        public DefaultableBoolean CaptionVisible { get { return captionVisible; } set { captionVisible = value; grid.LayoutChanged(); } }
        public AutoFitStyle AutoFitStyle { get { return autoFitStyle; } set { autoFitStyle = value; grid.LayoutChanged(); } }
        public LoadStyle LoadStyle { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public TabNavigation TabNavigation { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }

        /// <summary>Root element of the grid, for hit tests with ElementFromPoint.</summary>
        public UIElement UIElement
        {
            get { return uiElement ?? (uiElement = new ControlUIElement(grid, grid, grid.HitTest)); }
        }
    }
}
