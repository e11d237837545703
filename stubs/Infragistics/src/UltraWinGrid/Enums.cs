// Stand-in for the Infragistics UltraWinGrid enumerations (values as the callers use them).
using System;

namespace Infragistics.Win.UltraWinGrid
{
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }

    public enum AllowAddNew { Default, No, Yes, TemplateOnBottom, TemplateOnTop, FixedAddRowOnTop, FixedAddRowOnBottom, FixedAddRowOnTopWithButton }

    public enum AllowRowSummaries { Default, False, True }

    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }

    public enum CellClickAction { Default, Edit, EditAndSelectText, CellSelect, RowSelect }

    public enum CellDisplayStyle { Default, FullEditorDisplay, FormattedText, PlainText }

    public enum ColumnStyle { Default, Edit, EditButton, CheckBox, DropDown, DropDownList, Image, Button }

    public enum FilterUIType { Default, HeaderIcons, FilterRow }

    public enum GroupBySummaryDisplayStyle { Default, Text, SummaryCells, SummaryCellsAlwaysBelowDescription }

    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti }

    public enum LoadStyle { PreloadRows, LoadOnDemand }

    public enum RefreshRow { FireInitializeRow, RefreshDisplay, ReloadData }

    public enum RowSelectorHeaderStyle { Default, None, ExtendFirstColumn, SeparateElement, ColumnChooserButton, ColumnChooserButtonFixedSize }

    public enum RowSizing { Default, Fixed, Free, AutoFixed, AutoFree }

    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }

    public enum ScrollStyle { Deferred, Immediate }

    public enum SelectType { Default, None, Single, Extended }

    public enum SortIndicator { Default, None, Ascending, Descending, Disabled }

    [Flags]
    public enum SummaryDisplayAreas { Default = 0, None = 1, Top = 2, Bottom = 4 }

    public enum TabNavigation { Default, NextCell, NextControl }

    public enum UltraGridAction { EnterEditMode, ExitEditMode, CommitRow }

    public enum ViewStyleBand { Vertical, Horizontal, OutlookGroupBy }
}
