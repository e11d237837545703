/*
 * Extends the UltraGrid control with a right-click menu that copies, pastes, deletes and exports
 * rows, and with behaviour options read from public input_ fields. The constructor wires the grid
 * events and builds the menu. InitializeLayout then applies the input options, restores saved
 * column widths from the settings store and may call SetLayout to theme every appearance from the
 * layout store. AfterColPosChanged writes widths back, gated by two flags that InitializeLayout
 * raises and lowers. Copy fills a private DataTable that Paste replays through AddNew, and Delete
 * copies before deleting. Exports go through a save dialog that remembers its folder per grid and
 * menu item.
 */
namespace bradavel.windows.controls.grids.foundation
{
    /// <summary>
    /// The public input_ fields are plain fields, not properties, so setting one does nothing at
    /// once. Each is read later, when the event or method that uses it runs. Most are read in
    /// InitializeLayout, so an owner must set them before that event fires, which for this grid is
    /// usually when a data source is bound. A few are read in the constructor or in mouse and edit
    /// events instead, as noted on each field.
    /// </summary>
    public class ctlGrid : Infragistics.Win.UltraWinGrid.UltraGrid
    {
        /// <summary>
        /// Created once in the constructor and reused by every .xls export started from the menu.
        /// No other member of the class reads it, and it receives the whole grid on each call.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter ctlGridExcelExporter;

        /// <summary>
        /// Shared by the PDF and XPS menu handlers. Each call passes the target format, so one
        /// instance serves both formats and keeps no per-format state between calls.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter ctlGridDocumentExporter;

        /// <summary>
        /// Public so an owner can add, remove or reorder items. The constructor fills it with Copy,
        /// Paste, Delete and the Exports submenu, in that order, and makes it the grid's context
        /// menu, so it opens on every right click over the grid.
        /// </summary>
        public System.Windows.Forms.ContextMenuStrip ContextMenuStrip_ctlGrid;

        /// <summary>
        /// Public so an owner can hide, relabel or re-enable the item. Its Click handler rebuilds
        /// the private copy buffer from the selected rows of band 0, and Delete calls the same
        /// handler directly.
        /// </summary>
        public System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_CopySelectedRows;

        /// <summary>
        /// MouseDown sets Enabled on every right click from the state of the copy buffer. Any
        /// Enabled value an owner sets is therefore overwritten the next time the menu is opened
        /// with the right mouse button.
        /// </summary>
        public System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_PasteRows;

        /// <summary>
        /// MouseDown sets Visible on every right click from the number of selected rows. An owner's
        /// Visible setting lasts only until the next right click.
        /// </summary>
        public System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_DeleteRows;

        /// <summary>
        /// Parent of the six export entries. It has no Click handler of its own and only opens the
        /// submenu, so a click on it exports nothing.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Exports;

        /// <summary>
        /// Its handler asks for an .xls file and writes the whole grid through
        /// UltraGridExcelExporter. It does not go through ExportData.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Exports_ToExcel;

        /// <summary>
        /// Goes through ExportData with type WORD, so like the CSV entry it writes only the
        /// selected rows of band 0, as tab-separated text.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Exports_ToWord;

        /// <summary>
        /// The PDF and XPS entries both use the shared document exporter. Their handlers differ
        /// only in the file filter and in the format value passed to Export.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Exports_ToPDF;

        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Exports_ToXPS;

        /// <summary>
        /// Goes through ExportData with type CSV, so the file holds one header line plus one
        /// semicolon-separated line per selected row of band 0.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Exports_ToCSV;

        /// <summary>
        /// Its handler ignores the grid's selection and works from the bound table, so every row of
        /// that table is written whatever the user has selected.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Exports_ToXML;

        /// <summary>
        /// Makes a caret visible in the given window. AfterEnterEditMode calls it on the edit box
        /// handle right after CreateCaret, once for each custom caret.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("user32.dll")]
        private static extern bool ShowCaret(System.IntPtr hWnd);

        /// <summary>
        /// Gives the window a new caret whose shape is taken from the passed bitmap handle. Any
        /// earlier caret of that window is replaced. AfterEnterEditMode passes a small bitmap that
        /// it draws itself.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("User32.dll")]
        private static extern bool CreateCaret(System.IntPtr hWnd, System.IntPtr hBitmap, int nWidth, int nHeight);

        /// <summary>
        /// Frees a GDI object handle. It is used only on the bitmap handle of the previous custom
        /// caret, after a newer caret has replaced it.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("gdi32.dll")]
        private static extern bool DeleteObject(System.IntPtr hObject);

        /// <summary>
        /// Holds the HBITMAP of the custom caret in use, or zero before the first one is made. The
        /// caret keeps using its bitmap after CreateCaret returns, so the handle is kept here and
        /// is freed only when the next caret replaces it.
        /// </summary>
        private System.IntPtr private_CaretBitmap = System.IntPtr.Zero;

        /// <summary>
        /// Read in InitializeLayout. True makes a cell click select the whole row. False leaves the
        /// grid's cell click action at whatever it was, and does not force cell selection.
        /// </summary>
        public bool input_WithFullRowSelect = false;

        /// <summary>
        /// Read in InitializeLayout to decide whether the group-by box, which the constructor
        /// hides, is shown. The translated prompt text is set in either case, so it is ready if the
        /// box is shown later.
        /// </summary>
        public bool input_WithGroupByBox = false;

        /// <summary>
        /// Switches row selection between Single and Extended in InitializeLayout. When true, it
        /// also turns off hover selection in MouseMove, whatever input_WithAutoSelect says.
        /// </summary>
        public bool input_WithMultiSelect = false;

        /// <summary>
        /// Default true. InitializeLayout applies it first and input_WithColumnChooser can force
        /// row selectors back on afterwards. False therefore hides row selectors only when the
        /// column chooser is off.
        /// </summary>
        public bool input_WithRowSelectors = true;

        /// <summary>
        /// Read only inside SetLayout. It matters only when SetLayout runs, either called by the
        /// owner or at the end of InitializeLayout through input_WithAutoSetLayout.
        /// </summary>
        public bool input_WithAlternateColor = false;

        /// <summary>
        /// True sets the filter UI type to a filter row in InitializeLayout. False leaves
        /// FilterUIType untouched instead of setting it back to a default.
        /// </summary>
        public bool input_WithFilterRow = false;

        /// <summary>
        /// In InitializeLayout this puts a column chooser button in the row selector header and
        /// forces row selectors on. A themed RowSelectorHeaderStyle applied later by SetLayout can
        /// replace that header style.
        /// </summary>
        public bool input_WithColumnChooser = false;

        /// <summary>
        /// Turns on row summaries for band 0 only, shown at the top and below group-by
        /// descriptions. Child bands keep their own summary settings.
        /// </summary>
        public bool input_WithSummaries = false;

        /// <summary>
        /// Default true. Restoring saved widths also needs input_WithAutoSizeColumns to be false.
        /// Saving in AfterColPosChanged checks only this flag and the two initialisation flags, so
        /// with auto-sizing on, widths are written but not read back.
        /// </summary>
        public bool input_RememberColumnWidth = true;

        /// <summary>
        /// When true, band 0 columns typed exactly Decimal or Double get a numeric format built
        /// from input_DecimalPlaces and right alignment. Other column types and child bands are
        /// left as they are.
        /// </summary>
        public bool input_WithFormatDecimal = false;

        /// <summary>
        /// Appended after the decimal point of the column format, so its characters act as .NET
        /// custom format characters. Each 0 forces a digit, and a # would show a digit only when
        /// one is needed. Used only when input_WithFormatDecimal is true.
        /// </summary>
        public string input_DecimalPlaces = "0000";

        /// <summary>
        /// Pixel height given to each row the first time it is initialised. Zero turns the fixed
        /// height off and leaves row height to the grid, limited by input_RowHeightAutoAdjust.
        /// </summary>
        public int input_RowHeight = 0;

        /// <summary>
        /// Consulted only when input_RowHeight is 0. True caps newly initialised rows that are
        /// taller than half of the grid's height. False keeps whatever height the grid computed.
        /// </summary>
        public bool input_RowHeightAutoAdjust = true;

        /// <summary>
        /// Turns on hover selection in MouseMove. That code runs only in single-select mode and on
        /// a grid with at least one row.
        /// </summary>
        public bool input_WithAutoSelect = false;

        /// <summary>
        /// With hover selection on, true selects and activates the cell under the pointer. False
        /// selects and activates its row.
        /// </summary>
        public bool input_WithAutoCellSelect = false;

        /// <summary>
        /// When true, InitializeLayout ends by calling SetLayout. At that point
        /// private_IsInitializing is still true, so a column change caused by theming is not saved
        /// as a width.
        /// </summary>
        public bool input_WithAutoSetLayout = false;

        /// <summary>
        /// Sets AutoFitStyle to ResizeAllColumns in InitializeLayout and skips restoring saved
        /// widths, because the grid sizes all columns to fit its width.
        /// </summary>
        public bool input_WithAutoSizeColumns = false;

        /// <summary>
        /// Decides whether the Copy, Paste and Delete items get Ctrl+C, Ctrl+V and Ctrl+X as menu
        /// shortcut keys.
        /// </summary>
        public bool input_WithContextMenuShortcutKeys = false;

        /// <summary>
        /// Default true: a click on a cell button opens the modal text editor and writes the
        /// accepted text back into the cell. False leaves the click for the owner to handle.
        /// </summary>
        public bool input_WithClickCellButtonEvent = true;

        /// <summary>
        /// Default true: each time a cell enters edit mode, the caret of the edit text box is
        /// replaced with a custom bitmap drawn in AfterEnterEditMode.
        /// </summary>
        public bool input_WithCustomCaret = true;

        /// <summary>
        /// Supplies translated texts by key, with a fallback literal for each lookup. Used for menu
        /// texts and tooltips, the group-by prompt, the editor title and the file dialog filters.
        /// </summary>
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();

        /// <summary>
        /// Stores string settings by key. Two kinds are kept here: column widths keyed by program,
        /// parent, grid, band and column, and the last export folder per grid name and menu item
        /// name.
        /// </summary>
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();

        /// <summary>
        /// Theme store read by SetLayout and by the filter drop-down handler. Each lookup passes
        /// the current value as a fallback, so a key missing from the store leaves that value as it
        /// was.
        /// </summary>
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

        /// <summary>
        /// Supplies the menu item images by name. Platform, colour and size come from shared static
        /// settings, so every item in the menu uses the same image style.
        /// </summary>
        private bradavel.resources.clsResources private_clsResources = new bradavel.resources.clsResources();

        /// <summary>
        /// Set to true at the end of the first InitializeLayout and never set back to false. From
        /// then on, width saving stays possible for the rest of the grid's life.
        /// </summary>
        private bool private_IsInitialized = false;

        /// <summary>
        /// True only while InitializeLayout runs. AfterColPosChanged checks it so that widths
        /// restored or changed during that pass are not written back.
        /// </summary>
        private bool private_IsInitializing = false;

        /// <summary>
        /// Starts as true. The hover-selection check in MouseMove requires it together with the two
        /// input flags.
        /// </summary>
        private bool private_WithAutoSelectOverride = true;

        /// <summary>
        /// Per-instance copy buffer. Copy rebuilds its schema from the visible band 0 columns.
        /// Delete fills it through Copy before deleting. Paste replays it row by row, and MouseDown
        /// enables Paste only while it holds rows.
        /// </summary>
        private System.Data.DataTable private_DataTable_CopyPaste = new System.Data.DataTable();

        private bool private_IsControlKey = false;

        private bool private_IsShiftKey = false;

        /// <summary>
        /// Holds the numeric key code as a string, for example "65" when the A key is pressed.
        /// </summary>
        private string private_CurrentKey = "";

        /// <summary>
        /// Wires the event handlers, builds the context menu with its images and translated texts,
        /// and creates both exporters. Image and translation lookups run here, so the resource and
        /// language helpers are called as soon as the control is constructed.
        /// </summary>
        public ctlGrid()
        {
            // Each handler is removed before it is added, so one instance never ends up with the
            // same handler wired twice.
            this.InitializeLayout -= new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ctlGrid_InitializeLayout);
            this.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ctlGrid_InitializeLayout);
            this.InitializeRow -= new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGrid_InitializeRow);
            this.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGrid_InitializeRow);
            this.AfterColPosChanged -= new Infragistics.Win.UltraWinGrid.AfterColPosChangedEventHandler(this.ctlGrid_AfterColPosChanged);
            this.AfterColPosChanged += new Infragistics.Win.UltraWinGrid.AfterColPosChangedEventHandler(this.ctlGrid_AfterColPosChanged);
            this.MouseMove -= new System.Windows.Forms.MouseEventHandler(this.ctlGrid_MouseMove);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.ctlGrid_MouseMove);
            this.MouseDown -= new System.Windows.Forms.MouseEventHandler(this.ctlGrid_MouseDown);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ctlGrid_MouseDown);
            this.BeforeRowFilterDropDown -= new Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventHandler(this.ctlGrid_BeforeRowFilterDropDown);
            this.BeforeRowFilterDropDown += new Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventHandler(this.ctlGrid_BeforeRowFilterDropDown);
            this.ClickCellButton -= new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ctlGrid_ClickCellButton);
            this.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.ctlGrid_ClickCellButton);
            this.KeyDown -= new System.Windows.Forms.KeyEventHandler(this.ctlGrid_KeyDown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ctlGrid_KeyDown);
            this.KeyPress -= new System.Windows.Forms.KeyPressEventHandler(this.ctlGrid_KeyPress);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ctlGrid_KeyPress);
            this.AfterEnterEditMode -= new System.EventHandler(this.ctlGrid_AfterEnterEditMode);
            this.AfterEnterEditMode += new System.EventHandler(this.ctlGrid_AfterEnterEditMode);
            // Starts hidden. InitializeLayout later shows it or keeps it hidden according to
            // input_WithGroupByBox.
            this.DisplayLayout.GroupByBox.Hidden = true;
            // Each menu item below is built in the same order: name, optional shortcut, size,
            // literal text, click handler, image, then the translated text and tooltip.
            this.ToolStripMenuItem_CopySelectedRows = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_CopySelectedRows.Name = "ToolStripMenuItem_CopySelectedRows";
            // The input fields still hold their initial values when the constructor runs. Any
            // value the owner sets afterwards has no effect on these shortcut keys.
            if (this.input_WithContextMenuShortcutKeys)
            {
                this.ToolStripMenuItem_CopySelectedRows.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.C | System.Windows.Forms.Keys.Control)));
            }

            this.ToolStripMenuItem_CopySelectedRows.Size = new System.Drawing.Size(248, 22);
            this.ToolStripMenuItem_CopySelectedRows.Text = "Copy selected Row(s)";
            this.ToolStripMenuItem_CopySelectedRows.Click += new System.EventHandler(this.ToolStripMenuItem_CopySelectedRows_Click);
            // The text set just above is replaced at once by the translated text. The earlier
            // literal only matters if the language lookup throws.
            this.ToolStripMenuItem_CopySelectedRows.Image = private_clsResources.GetImage("copy", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_CopySelectedRows.Text = private_clsLanguages.GetText("ToolStripMenuItem_CopySelectedRows.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Copy selected rows");
            this.ToolStripMenuItem_CopySelectedRows.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_CopySelectedRows.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Copy selected rows");
            this.ToolStripMenuItem_PasteRows = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_PasteRows.Name = "ToolStripMenuItem_PasteRows";
            if (this.input_WithContextMenuShortcutKeys)
            {
                this.ToolStripMenuItem_PasteRows.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.V | System.Windows.Forms.Keys.Control)));
            }

            this.ToolStripMenuItem_PasteRows.Size = new System.Drawing.Size(248, 22);
            this.ToolStripMenuItem_PasteRows.Text = "Paste Row(s)";
            this.ToolStripMenuItem_PasteRows.Click += new System.EventHandler(this.ToolStripMenuItem_PasteRows_Click);
            this.ToolStripMenuItem_PasteRows.Image = private_clsResources.GetImage("paste", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_PasteRows.Text = private_clsLanguages.GetText("ToolStripMenuItem_PasteRows.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Paste rows");
            this.ToolStripMenuItem_PasteRows.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_PasteRows.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Paste rows");
            this.ToolStripMenuItem_DeleteRows = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_DeleteRows.Name = "ToolStripMenuItem_DeleteRows";
            if (this.input_WithContextMenuShortcutKeys)
            {
                this.ToolStripMenuItem_DeleteRows.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.X | System.Windows.Forms.Keys.Control)));
            }

            this.ToolStripMenuItem_DeleteRows.Size = new System.Drawing.Size(248, 22);
            this.ToolStripMenuItem_DeleteRows.Text = "Delete Row(s)";
            this.ToolStripMenuItem_DeleteRows.Click += new System.EventHandler(this.ToolStripMenuItem_DeleteRows_Click);
            this.ToolStripMenuItem_DeleteRows.Image = private_clsResources.GetImage("delete", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_DeleteRows.Text = private_clsLanguages.GetText("ToolStripMenuItem_DeleteRows.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Delete rows");
            this.ToolStripMenuItem_DeleteRows.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_DeleteRows.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Delete rows");
            this.ToolStripMenuItem_Exports_ToExcel = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Exports_ToExcel.Name = "ToolStripMenuItem_Exports_ToExcel";
            this.ToolStripMenuItem_Exports_ToExcel.Size = new System.Drawing.Size(120, 22);
            this.ToolStripMenuItem_Exports_ToExcel.Text = "To Excel";
            this.ToolStripMenuItem_Exports_ToExcel.Click += new System.EventHandler(this.ToolStripMenuItem_Exports_ToExcel_Click);
            this.ToolStripMenuItem_Exports_ToExcel.Image = private_clsResources.GetImage("excel", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_Exports_ToExcel.Text = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToExcel.Text", bradavel.foundation._Variables.static_LanguageNamespace, "to Excel");
            this.ToolStripMenuItem_Exports_ToExcel.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToExcel.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "to Excel");
            this.ToolStripMenuItem_Exports_ToWord = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Exports_ToWord.Name = "ToolStripMenuItem_Exports_ToWord";
            this.ToolStripMenuItem_Exports_ToWord.Size = new System.Drawing.Size(120, 22);
            this.ToolStripMenuItem_Exports_ToWord.Text = "To Word";
            this.ToolStripMenuItem_Exports_ToWord.Click += new System.EventHandler(this.ToolStripMenuItem_Exports_ToWord_Click);
            this.ToolStripMenuItem_Exports_ToWord.Image = private_clsResources.GetImage("word", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_Exports_ToWord.Text = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToWord.Text", bradavel.foundation._Variables.static_LanguageNamespace, "to Word");
            this.ToolStripMenuItem_Exports_ToWord.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToWord.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "to Word");
            this.ToolStripMenuItem_Exports_ToPDF = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Exports_ToPDF.Name = "ToolStripMenuItem_Exports_ToPDF";
            this.ToolStripMenuItem_Exports_ToPDF.Size = new System.Drawing.Size(120, 22);
            this.ToolStripMenuItem_Exports_ToPDF.Text = "To PDF";
            this.ToolStripMenuItem_Exports_ToPDF.Click += new System.EventHandler(this.ToolStripMenuItem_Exports_ToPDF_Click);
            this.ToolStripMenuItem_Exports_ToPDF.Image = private_clsResources.GetImage("pdf", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_Exports_ToPDF.Text = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToPDF.Text", bradavel.foundation._Variables.static_LanguageNamespace, "to PDF");
            this.ToolStripMenuItem_Exports_ToPDF.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToPDF.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "to PDF");
            this.ToolStripMenuItem_Exports_ToXPS = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Exports_ToXPS.Name = "ToolStripMenuItem_Exports_ToXPS";
            this.ToolStripMenuItem_Exports_ToXPS.Size = new System.Drawing.Size(120, 22);
            this.ToolStripMenuItem_Exports_ToXPS.Text = "To XPS";
            this.ToolStripMenuItem_Exports_ToXPS.Click += new System.EventHandler(this.ToolStripMenuItem_Exports_ToXPS_Click);
            this.ToolStripMenuItem_Exports_ToXPS.Image = private_clsResources.GetImage("xps", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_Exports_ToXPS.Text = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToXPS.Text", bradavel.foundation._Variables.static_LanguageNamespace, "to XPS");
            this.ToolStripMenuItem_Exports_ToXPS.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToXPS.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "to XPS");
            this.ToolStripMenuItem_Exports_ToCSV = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Exports_ToCSV.Name = "ToolStripMenuItem_Exports_ToCSV";
            this.ToolStripMenuItem_Exports_ToCSV.Size = new System.Drawing.Size(120, 22);
            this.ToolStripMenuItem_Exports_ToCSV.Text = "To CSV";
            this.ToolStripMenuItem_Exports_ToCSV.Click += new System.EventHandler(this.ToolStripMenuItem_Exports_ToCSV_Click);
            this.ToolStripMenuItem_Exports_ToCSV.Image = private_clsResources.GetImage("csv", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_Exports_ToCSV.Text = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToCSV.Text", bradavel.foundation._Variables.static_LanguageNamespace, "to CSV");
            this.ToolStripMenuItem_Exports_ToCSV.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToCSV.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "to CSV");
            this.ToolStripMenuItem_Exports_ToXML = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Exports_ToXML.Name = "ToolStripMenuItem_Exports_ToXML";
            this.ToolStripMenuItem_Exports_ToXML.Size = new System.Drawing.Size(120, 22);
            this.ToolStripMenuItem_Exports_ToXML.Text = "To XML";
            this.ToolStripMenuItem_Exports_ToXML.Click += new System.EventHandler(this.ToolStripMenuItem_Exports_ToXML_Click);
            this.ToolStripMenuItem_Exports_ToXML.Image = private_clsResources.GetImage("xml", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_Exports_ToXML.Text = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToXML.Text", bradavel.foundation._Variables.static_LanguageNamespace, "to XML");
            this.ToolStripMenuItem_Exports_ToXML.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_Exports_ToXML.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "to XML");
            this.ToolStripMenuItem_Exports = new System.Windows.Forms.ToolStripMenuItem();
            // The export entries appear in the order listed here: .xls, .doc, PDF, XPS, CSV and
            // XML.
            this.ToolStripMenuItem_Exports.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] { this.ToolStripMenuItem_Exports_ToExcel, this.ToolStripMenuItem_Exports_ToWord, this.ToolStripMenuItem_Exports_ToPDF, this.ToolStripMenuItem_Exports_ToXPS, this.ToolStripMenuItem_Exports_ToCSV, this.ToolStripMenuItem_Exports_ToXML });
            this.ToolStripMenuItem_Exports.Name = "ToolStripMenuItem_Exports";
            this.ToolStripMenuItem_Exports.Size = new System.Drawing.Size(245, 22);
            this.ToolStripMenuItem_Exports.Text = "Exports";
            this.ToolStripMenuItem_Exports.Image = private_clsResources.GetImage("arrowright", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
            this.ToolStripMenuItem_Exports.Text = private_clsLanguages.GetText("ToolStripMenuItem_Exports.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Exports");
            this.ToolStripMenuItem_Exports.ToolTipText = private_clsLanguages.GetText("ToolStripMenuItem_Exports.ToolTipText", bradavel.foundation._Variables.static_LanguageNamespace, "Exports");
            this.ContextMenuStrip_ctlGrid = new System.Windows.Forms.ContextMenuStrip();
            // Copy, Paste and Delete come first and Exports last. MouseDown changes Paste's
            // Enabled and Delete's Visible before the menu is shown.
            this.ContextMenuStrip_ctlGrid.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.ToolStripMenuItem_CopySelectedRows, this.ToolStripMenuItem_PasteRows, this.ToolStripMenuItem_DeleteRows, this.ToolStripMenuItem_Exports });
            this.ContextMenuStrip_ctlGrid.Name = "ContextMenuStrip_ctlGrid";
            this.ContextMenuStrip_ctlGrid.Size = new System.Drawing.Size(246, 286);
            // The grid's own context menu is replaced. Any ContextMenuStrip the owner assigned
            // before construction is lost.
            this.ContextMenuStrip = this.ContextMenuStrip_ctlGrid;
            // Both exporters are created once per grid and reused by every later export, so they
            // keep no per-file state between exports.
            this.ctlGridExcelExporter = new Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter();
            this.ctlGridDocumentExporter = new Infragistics.Win.UltraWinGrid.DocumentExport.UltraGridDocumentExporter();
        }

        /// <summary>
        /// Applies the input_ options to the layout each time the grid raises InitializeLayout.
        /// Order matters here. Row selectors are set before the column chooser can force them on.
        /// Saved widths are restored before AutoFitStyle is set. SetLayout runs last, so theming
        /// sees the final settings.
        /// </summary>
        private void ctlGrid_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // The flag is raised for the whole handler so that column changes made while the
            // layout is being built are not written back to the settings store by
            // ctlGrid_AfterColPosChanged.
            this.private_IsInitializing = true;
            // Four spaces of padding are put in front of the translated prompt.
            this.DisplayLayout.GroupByBox.Prompt = "    " + private_clsLanguages.GetText("global.GroupByBox.Prompt", bradavel.foundation._Variables.static_LanguageNamespace, "Drag a column header here to group by that column");
            if (this.input_WithFullRowSelect)
            {
                e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            }

            // The group-by box is hidden in the constructor and only shown here, once the layout
            // exists and the input flag has been set by the owner.
            this.DisplayLayout.GroupByBox.Hidden = !this.input_WithGroupByBox;
            // Single allows one selected row at a time. Extended allows Ctrl and Shift selection
            // of several rows, and Copy, Delete, CSV and .doc exports then act on all of them.
            if (!this.input_WithMultiSelect)
            {
                this.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            }
            else
            {
                this.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
            }

            // Tab moves to the next cell inside the grid instead of leaving the grid for the next
            // control.
            this.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextCell;
            if (this.input_WithRowSelectors)
            {
                this.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
            }
            else
            {
                this.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            }

            if (this.input_WithFilterRow)
            {
                this.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow;
            }

            if (this.input_WithColumnChooser)
            {
                // The column chooser button sits in the row selector header, so row selectors are
                // switched back on here even when input_WithRowSelectors turned them off above.
                this.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
                this.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButtonFixedSize;
            }

            if (this.input_WithSummaries)
            {
                // Band 0 is indexed directly, so the grid must have at least one band when this
                // runs, or the index throws.
                this.DisplayLayout.Bands[0].Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.True;
                this.DisplayLayout.Bands[0].Override.GroupBySummaryDisplayStyle = Infragistics.Win.UltraWinGrid.GroupBySummaryDisplayStyle.SummaryCellsAlwaysBelowDescription;
                this.DisplayLayout.Bands[0].Override.SummaryDisplayArea = Infragistics.Win.UltraWinGrid.SummaryDisplayAreas.Top;
            }

            // Saved widths are applied only when auto-sizing is off. With ResizeAllColumns the
            // grid sets the widths itself, so restored values would be overwritten.
            if (this.input_RememberColumnWidth && !this.input_WithAutoSizeColumns)
            {
                // Every band and column is visited, including child bands. The decimal formatting
                // step below touches only band 0.
                foreach (Infragistics.Win.UltraWinGrid.UltraGridBand p_band in this.DisplayLayout.Bands)
                {
                    foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn p_column in p_band.Columns)
                    {
                        // The parent is checked for every column, not once. This is because the
                        // key's shape depends on whether the grid currently has a parent.
                        if (this.Parent != null)
                        {
                            // The key is built as static_Name.Parent.Name.Name.Band.index.column
                            // key.Width. For static_Name "App", a form "frmMain", a grid
                            // "ctlGrid1", band 0 and column "Price", the key is
                            // "App.frmMain.ctlGrid1.Band.0.Price.Width". It must match the key
                            // written in ctlGrid_AfterColPosChanged exactly, or the saved widths
                            // are never found again.
                            if (private_clsSettings.GetSetting("String", bradavel.foundation._Variables.static_Name + "." + this.Parent.Name + "." + this.Name + ".Band." + p_band.Index.ToString() + "." + p_column.Key + ".Width").ToString() != "")
                            {
                                // An empty setting means no width has been saved for this column,
                                // and its current width is kept. A non-empty value must parse as
                                // an integer, or Convert.ToInt32 throws here during layout
                                // initialisation.
                                this.DisplayLayout.Bands[p_band.Index].Columns[p_column.Index].Width = System.Convert.ToInt32(private_clsSettings.GetSetting("String", bradavel.foundation._Variables.static_Name + "." + this.Parent.Name + "." + this.Name + ".Band." + p_band.Index.ToString() + "." + p_column.Key + ".Width"));
                            }
                        }
                        else
                        {
                            // Without a parent, the key drops the parent segment, for example
                            // "App.ctlGrid1.Band.0.Price.Width". A grid that is later placed in a
                            // container reads a different key, so widths saved before that are not
                            // picked up.
                            if (private_clsSettings.GetSetting("String", bradavel.foundation._Variables.static_Name + "." + this.Name + ".Band." + p_band.Index.ToString() + "." + p_column.Key + ".Width").ToString() != "")
                            {
                                // Same restore as in the branch above, but read from the key
                                // without the parent segment.
                                this.DisplayLayout.Bands[p_band.Index].Columns[p_column.Index].Width = System.Convert.ToInt32(private_clsSettings.GetSetting("String", bradavel.foundation._Variables.static_Name + "." + this.Name + ".Band." + p_band.Index.ToString() + "." + p_column.Key + ".Width"));
                            }
                        }
                    }
                }
            }

            if (this.input_WithAutoSizeColumns)
            {
                // Set after the restore loop. With this style the grid sizes all columns to fill
                // its width, so any widths restored above would not hold.
                this.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            }

            // Only band 0 is formatted. Columns in child bands keep their default format.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn p_column in this.DisplayLayout.Bands[0].Columns)
            {
                if (this.input_WithFormatDecimal)
                {
                    // A column qualifies only if its type name is exactly System.Decimal or
                    // System.Double. The exclusive-or acts as an or, because no type matches both
                    // names. Nullable, Single and integer columns are left unformatted.
                    if (p_column.DataType.ToString() == "System.Decimal" ^ p_column.DataType.ToString() == "System.Double")
                    {
                        // The decimal-places string is joined to a custom numeric format, so each
                        // "0" forces one digit after the separator. With the default "0000",
                        // 1234567.891 is shown as "1,234,567.8910". The commas in the pattern turn
                        // on thousands grouping. They do not fix the group positions.
                        this.DisplayLayout.Bands[0].Columns[p_column.Index].Format = "##,###,####." + this.input_DecimalPlaces;
                        // Formatted numeric columns are right-aligned so that decimal separators
                        // line up, given the fixed number of places.
                        this.DisplayLayout.Bands[0].Columns[p_column.Index].CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                    }
                }
            }

            this.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextCell;
            if (this.input_WithAutoSetLayout)
            {
                // SetLayout runs while private_IsInitializing is still true, so a column change it
                // sets off is not saved as a width.
                this.SetLayout();
            }

            // Both flags are needed by ctlGrid_AfterColPosChanged. Widths are saved only after the
            // first full layout pass has finished and while no later pass is running.
            this.private_IsInitialized = true;
            this.private_IsInitializing = false;
        }

        /// <summary>
        /// Sets the height of each row when the grid first initialises it. Re-initialisations,
        /// which the grid raises again for rows it already has, leave the height alone.
        /// </summary>
        private void ctlGrid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            if (!e.ReInitialize)
            {
                // A fixed row height (non-zero) always wins over auto-adjust. Zero means the
                // height the grid computes is kept, subject to the cap below.
                if (this.input_RowHeight != 0)
                {
                    // A fixed height applies even when it is larger than the grid itself, because
                    // the auto-adjust cap in the other branch is skipped.
                    e.Row.Height = this.input_RowHeight;
                }
                else
                {

                    if (this.input_RowHeightAutoAdjust == true)
                    {
                        // Rows are checked only the first time they are initialised, not when they
                        // are re-initialised. A height taller than half of the grid's height is
                        // cut down to 40 percent of it. For a grid 400 pixels high, rows taller
                        // than 200 are set to 160. The cap is lower than the threshold, so a
                        // capped row is not caught again.
                        if (e.Row.Height > System.Convert.ToInt32(System.Convert.ToDecimal(this.Height) - System.Convert.ToDecimal(this.Height) / 100 * 50))
                        {
                            // Decimal arithmetic keeps the fractions until Convert.ToInt32 rounds
                            // half to even. For a grid 401 pixels high, the threshold is 401 −
                            // 200.5 = 200.5, which rounds to 200, and the cap is 401 − 240.6 =
                            // 160.4, which rounds to 160. Height is the whole control height,
                            // including headers and scroll bars.
                            e.Row.Height = System.Convert.ToInt32(System.Convert.ToDecimal(this.Height) - System.Convert.ToDecimal(this.Height) / 100 * 60);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes every column width to the settings store each time the grid raises
        /// AfterColPosChanged. It uses the same key shapes that InitializeLayout reads, with and
        /// without the parent segment.
        /// </summary>
        private void ctlGrid_AfterColPosChanged(object sender, Infragistics.Win.UltraWinGrid.AfterColPosChangedEventArgs e)
        {
            // This guard keeps the width save from running when widths are only being restored. If
            // the flags were checked in any other order or dropped, the widths restored during
            // InitializeLayout would be saved straight back, and so would the ones set by
            // AutoFitStyle.
            if (this.input_RememberColumnWidth && this.private_IsInitialized && !this.private_IsInitializing)
            {
                // One setting is written per column per band on each change. For two bands of five
                // columns each, one resize writes ten settings.
                foreach (Infragistics.Win.UltraWinGrid.UltraGridBand p_band in this.DisplayLayout.Bands)
                {
                    foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn p_column in p_band.Columns)
                    {
                        if (this.Parent != null)
                        {
                            // Every column of every band is written each time one column moves or
                            // is resized. After this, the stored widths always match the whole
                            // current layout, not only the changed column.
                            private_clsSettings.SetSetting("String", bradavel.foundation._Variables.static_Name + "." + this.Parent.Name + "." + this.Name + ".Band." + p_band.Index.ToString() + "." + p_column.Key + ".Width", p_column.Width.ToString());
                        }
                        else
                        {
                            // Without a parent the key drops the parent name, which matches the
                            // no-parent read in InitializeLayout.
                            private_clsSettings.SetSetting("String", bradavel.foundation._Variables.static_Name + "." + this.Name + ".Band." + p_band.Index.ToString() + "." + p_column.Key + ".Width", p_column.Width.ToString());
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Implements hover selection. On each mouse move the point under the cursor is hit-tested,
        /// and the cell or row found there is selected and activated.
        /// </summary>
        private void ctlGrid_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Hover selection works only in single-select mode. In multi-select mode, moving the
            // mouse would otherwise wipe out a selection the user built with Ctrl or Shift.
            // private_WithAutoSelectOverride is never cleared in the code shown, so only the two
            // input flags decide this.
            if (this.input_WithMultiSelect == false && this.input_WithAutoSelect == true && this.private_WithAutoSelectOverride == true)
            {
                // Hit-testing is skipped on an empty grid, because no cell can be under the
                // cursor.
                if (this.Rows.Count > 0)
                {
                    Infragistics.Win.UltraWinGrid.UltraGrid p_grid;
                    Infragistics.Win.UIElement p_uiElement;
                    Infragistics.Win.UltraWinGrid.UltraGridCell p_ultraGridCell;
                    p_grid = (Infragistics.Win.UltraWinGrid.UltraGrid)sender;
                    // MouseEventArgs already gives client coordinates, which is what
                    // ElementFromPoint expects. The null check covers points where no element is
                    // found.
                    p_uiElement = p_grid.DisplayLayout.UIElement.ElementFromPoint(new System.Drawing.Point(e.X, e.Y));
                    if (p_uiElement != null)
                    {
                        // GetContext searches the element's context for an UltraGridCell. Points
                        // over headers, row selectors or empty space give no cell, and nothing is
                        // selected.
                        if (p_uiElement.GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridCell)) is Infragistics.Win.UltraWinGrid.UltraGridCell)
                        {
                            p_ultraGridCell = (Infragistics.Win.UltraWinGrid.UltraGridCell)p_uiElement.GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridCell));
                            if (p_ultraGridCell != null)
                            {
                                if (this.input_WithAutoCellSelect == true)
                                {
                                    // The cell selection is cleared and reset only when the
                                    // hovered cell is not already selected. This avoids doing the
                                    // work on every mouse move inside the same cell.
                                    if (p_ultraGridCell.Selected == false)
                                    {
                                        this.Selected.Cells.Clear();
                                        p_ultraGridCell.Selected = true;
                                        // Activating the hovered cell also makes its row the
                                        // active row, so keyboard input then goes to that cell.
                                        p_ultraGridCell.Activated = true;
                                    }
                                }
                                else
                                {
                                    // In row mode the existing selection is not cleared. Selecting
                                    // a row in single-select mode is left to the grid, which
                                    // replaces the previous row.
                                    if (p_ultraGridCell.Row.Selected == false)
                                    {
                                        p_ultraGridCell.Row.Selected = true;
                                        p_ultraGridCell.Row.Activated = true;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Prepares the context menu on a right click. It moves the selection to the clicked row
        /// when needed, then sets Paste and Delete from the buffer and the selection.
        /// </summary>
        private void ctlGrid_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Only a right click gets this handling. It runs before the context menu opens, so the
            // row under the cursor becomes the target of Copy and Delete.
            if (e.Button == System.Windows.Forms.MouseButtons.Right)
            {
                Infragistics.Win.UltraWinGrid.UltraGrid p_grid;
                Infragistics.Win.UIElement p_uiElement;
                Infragistics.Win.UltraWinGrid.UltraGridCell p_ultraGridCell;
                p_grid = (Infragistics.Win.UltraWinGrid.UltraGrid)sender;
                // There is no row count check here, unlike MouseMove. On an empty grid the hit
                // test finds no cell and only the menu updates below run.
                p_uiElement = p_grid.DisplayLayout.UIElement.ElementFromPoint(new System.Drawing.Point(e.X, e.Y));
                if (p_uiElement != null)
                {
                    if (p_uiElement.GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridCell)) is Infragistics.Win.UltraWinGrid.UltraGridCell)
                    {
                        p_ultraGridCell = (Infragistics.Win.UltraWinGrid.UltraGridCell)p_uiElement.GetContext(typeof(Infragistics.Win.UltraWinGrid.UltraGridCell));
                        if (p_ultraGridCell != null)
                        {
                            // The row is reselected when either the row or the clicked cell is
                            // unselected. This way, a right click on an unselected row always
                            // moves the selection to that row.
                            if (p_ultraGridCell.Row.Selected == false || p_ultraGridCell.Selected == false)
                            {
                                // Activating the row also makes it the ActiveRow that Paste checks
                                // for a pending add-row.
                                p_ultraGridCell.Row.Selected = true;
                                p_ultraGridCell.Row.Activated = true;
                            }
                        }
                    }
                }

                // Paste is enabled only when an earlier Copy or Delete filled the private buffer.
                // The buffer belongs to this grid instance and is not the system clipboard.
                if (private_DataTable_CopyPaste.Rows.Count > 0)
                {
                    this.ToolStripMenuItem_PasteRows.Enabled = true;
                }
                else
                {
                    this.ToolStripMenuItem_PasteRows.Enabled = false;
                }

                // Delete is hidden, not disabled, when nothing is selected. This runs after the
                // reselection above, so a right click on any cell usually leaves it visible.
                if (this.Selected.Rows.Count == 0)
                {
                    this.ToolStripMenuItem_DeleteRows.Visible = false;
                }
                else
                {
                    this.ToolStripMenuItem_DeleteRows.Visible = true;
                }
            }
        }

        /// <summary>
        /// Runs each time a filter drop-down is about to open. The theme is read again on every
        /// opening, so the next drop-down picks up any change in the layout store without the grid
        /// being rebuilt.
        /// </summary>
        private void ctlGrid_BeforeRowFilterDropDown(object sender, Infragistics.Win.UltraWinGrid.BeforeRowFilterDropDownEventArgs e)
        {
            Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
            // Each colour falls back to the drop-down's current value when the theme has no entry.
            // A new Appearance object is assigned, so that changes do not reach an Appearance
            // shared with other elements.
            v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.FilterDropDown.Appearance.BackColor", e.ValueList.Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
            v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.FilterDropDown.Appearance.BackColor2", e.ValueList.Appearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
            v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.FilterDropDown.Appearance.ForeColor", e.ValueList.Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
            v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.FilterDropDown.Appearance.BorderColor", e.ValueList.Appearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
            v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.FilterDropDown.Appearance.BorderColor2", e.ValueList.Appearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
            // The appearance is passed by ref, so SetFont may change it or replace the local
            // object before it is assigned below.
            private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.FilterDropDown.Appearance", bradavel.windows._Variables.static_LayoutNamespace);
            e.ValueList.Appearance = v_appearance;
        }

        /// <summary>
        /// Opens a modal text editor for a clicked cell button. The editor starts with the cell's
        /// value and, when possible, is owned by the nearest form found above the grid.
        /// </summary>
        private void ctlGrid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            // Cell buttons open the modal text editor only when this flag is on. With it off, the
            // owner can handle ClickCellButton itself.
            if (this.input_WithClickCellButtonEvent == true)
            {
                bradavel.windows.forms.frmTextEditor p_frmTextEditor = new bradavel.windows.forms.frmTextEditor();
                // A new editor is created for each click. Its title joins two translated words
                // with a space, each with its own fallback literal.
                p_frmTextEditor.Text = private_clsLanguages.GetText("global.Enter", bradavel.foundation._Variables.static_LanguageNamespace, "Enter") + " " + private_clsLanguages.GetText("global.Value", bradavel.foundation._Variables.static_LanguageNamespace, "Value");
                // A null cell value gives an empty text.
                p_frmTextEditor.input_Text = System.Convert.ToString(e.Cell.Value);
                // A grid without a parent skips the owner search entirely, and the editor opens
                // with input_Parent left unset.
                if (this.Parent != null)
                {
                    // The owning form is searched up to three levels above the grid. A cast to
                    // Form throws when that level is a container such as a panel, and the catch
                    // moves on to the next level. If no form is found within three levels,
                    // input_Parent stays unset.
                    try
                    {
                        // For an MDI child, the editor is owned by the MDI parent and not by the
                        // child form.
                        if (((System.Windows.Forms.Form)this.Parent).IsMdiChild)
                        {
                            p_frmTextEditor.input_Parent = ((System.Windows.Forms.Form)this.Parent).MdiParent;
                        }
                        else
                        {
                            p_frmTextEditor.input_Parent = (System.Windows.Forms.Form)this.Parent;
                        }
                    }
                    catch
                    {
                        try
                        {
                            // For a grid inside a panel on a form, the cast at the first level
                            // throws. This second level then finds the form and uses it as owner,
                            // or its MDI parent if the form is an MDI child.
                            if (((System.Windows.Forms.Form)this.Parent.Parent).IsMdiChild)
                            {
                                p_frmTextEditor.input_Parent = ((System.Windows.Forms.Form)this.Parent.Parent).MdiParent;
                            }
                            else
                            {
                                p_frmTextEditor.input_Parent = (System.Windows.Forms.Form)this.Parent.Parent;
                            }
                        }
                        catch
                        {
                            try
                            {
                                if (((System.Windows.Forms.Form)this.Parent.Parent.Parent).IsMdiChild)
                                {
                                    p_frmTextEditor.input_Parent = ((System.Windows.Forms.Form)this.Parent.Parent.Parent).MdiParent;
                                }
                                else
                                {
                                    p_frmTextEditor.input_Parent = (System.Windows.Forms.Form)this.Parent.Parent.Parent;
                                }
                            }
                            catch
                            {
                            }
                        }
                    }
                }

                // The cell is written only on OK. Cancel leaves the value unchanged.
                if (p_frmTextEditor.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    e.Cell.Value = p_frmTextEditor.return_Text;
                }
            }
        }

        /// <summary>
        /// Records the modifier state and key code of the last key pressed into three private
        /// fields.
        /// </summary>
        private void ctlGrid_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // The last key state is stored on every key press. Nothing else in this class reads
            // these fields.
            private_IsControlKey = e.Control;
            private_IsShiftKey = e.Shift;
            private_CurrentKey = e.KeyValue.ToString();
        }

        private void ctlGrid_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
        }

        /// <summary>
        /// Replaces the caret of the cell editor each time a cell enters edit mode. It draws a
        /// two-pixel-wide bitmap one pixel shorter than the edit box, makes a caret from it, frees
        /// the previous caret bitmap and shows the new caret.
        /// </summary>
        private void ctlGrid_AfterEnterEditMode(object sender, System.EventArgs e)
        {
            if (this.input_WithCustomCaret)
            {
                // The editor control of a cell in edit mode is taken to be the grid's first child
                // control. The cast to TextBox throws if that child is a different control type.
                if (((Infragistics.Win.UltraWinGrid.UltraGrid)sender).Controls.Count > 0)
                {
                    System.Windows.Forms.TextBox p_textBox = (System.Windows.Forms.TextBox)((Infragistics.Win.UltraWinGrid.UltraGrid)sender).Controls[0];
                    if (p_textBox != null)
                    {
                        // A zero-height text box would give a bitmap with a height of minus one.
                        // The bitmap constructor rejects that, so the caret is not replaced.
                        if (p_textBox.Height != 0)
                        {
                            // For an edit box 20 pixels high, this gives a bitmap 2 pixels wide
                            // and 19 pixels high.
                            System.Drawing.Bitmap p_bitmap = new System.Drawing.Bitmap(2, p_textBox.Height - 1);
                            using (System.Drawing.Graphics graphics = System.Drawing.Graphics.FromImage(p_bitmap))
                            {
                                // The fill starts at the caret's character position inside a
                                // bitmap that is only two pixels wide. This means only a part of
                                // the bitmap may be painted yellow.
                                graphics.FillRectangle(System.Drawing.Brushes.Yellow, p_textBox.GetPositionFromCharIndex(p_textBox.SelectionStart).X, p_textBox.GetPositionFromCharIndex(p_textBox.SelectionStart).Y, p_bitmap.Width, p_bitmap.Height);
                            }

                            // GetHbitmap creates a separate GDI bitmap from the managed one.
                            // Disposing p_bitmap afterwards therefore leaves this handle valid for
                            // the caret.
                            System.IntPtr p_hBitmap = p_bitmap.GetHbitmap();
                            CreateCaret(p_textBox.Handle, p_hBitmap, p_bitmap.Height, p_bitmap.Width);
                            p_bitmap.Dispose();
                            // The previous caret has been replaced, so its bitmap is no longer in use.
                            if (private_CaretBitmap != System.IntPtr.Zero)
                            {
                                DeleteObject(private_CaretBitmap);
                            }

                            // The new handle is kept so that the next edit-mode entry can free it
                            // once its own caret has replaced this one.
                            private_CaretBitmap = p_hBitmap;
                            // CreateCaret alone leaves a new caret hidden, so ShowCaret is needed
                            // for it to appear.
                            ShowCaret(p_textBox.Handle);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Themes the grid from the layout store in three steps: spacings, border styles, then one
        /// Appearance per grid element with five colours and a font. Every lookup passes the
        /// current value as its fallback, so a key missing from the store keeps the current
        /// setting. It is public, so an owner can call it again without rebinding.
        /// </summary>
        public void SetLayout()
        {
            // Appearances are reset first so that values from an earlier theme pass do not carry
            // over. Each block below then builds its Appearance again from the theme store.
            this.DisplayLayout.Override.ResetAppearances();
            // Each spacing value is passed through ToString and int.Parse. The theme store can
            // return a boxed value of any type, but the value must read as a whole number, or
            // layout fails with a FormatException.
            this.DisplayLayout.Override.RowSpacingBefore = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSpacingBefore", this.DisplayLayout.Override.RowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.RowSpacingAfter = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSpacingAfter", this.DisplayLayout.Override.RowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.CellSpacing = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.CellSpacing", this.DisplayLayout.Override.CellSpacing, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.CellPadding = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.CellPadding", this.DisplayLayout.Override.CellPadding, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.TemplateAddRowSpacingBefore = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowSpacingBefore", this.DisplayLayout.Override.TemplateAddRowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.TemplateAddRowSpacingAfter = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowSpacingAfter", this.DisplayLayout.Override.TemplateAddRowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.FilterRowSpacingBefore = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowSpacingBefore", this.DisplayLayout.Override.FilterRowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.FilterRowSpacingAfter = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowSpacingAfter", this.DisplayLayout.Override.FilterRowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.GroupByRowSpacingBefore = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowSpacingBefore", this.DisplayLayout.Override.GroupByRowSpacingBefore, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            this.DisplayLayout.Override.GroupByRowSpacingAfter = int.Parse((private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowSpacingAfter", this.DisplayLayout.Override.GroupByRowSpacingAfter, bradavel.windows._Variables.static_LayoutNamespace)).ToString());
            // Enum settings are unboxed with a direct cast. A stored value of a different type
            // throws InvalidCastException here.
            this.DisplayLayout.BorderStyle = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.BorderStyle", this.DisplayLayout.BorderStyle, bradavel.windows._Variables.static_LayoutNamespace);
            // When input_WithColumnChooser set this header style in InitializeLayout, a themed
            // value here replaces it. A missing key keeps the column chooser button.
            this.DisplayLayout.Override.RowSelectorHeaderStyle = (Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSelectorHeaderStyle", this.DisplayLayout.Override.RowSelectorHeaderStyle, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.HeaderStyle = (Infragistics.Win.HeaderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.HeaderStyle", this.DisplayLayout.Override.HeaderStyle, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleCell = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleCell", this.DisplayLayout.Override.BorderStyleCell, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleFilterCell = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleFilterCell", this.DisplayLayout.Override.BorderStyleFilterCell, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleFilterOperator = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleFilterOperator", this.DisplayLayout.Override.BorderStyleFilterOperator, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleFilterRow = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleFilterRow", this.DisplayLayout.Override.BorderStyleFilterRow, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleHeader = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleHeader", this.DisplayLayout.Override.BorderStyleHeader, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleRow = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleRow", this.DisplayLayout.Override.BorderStyleRow, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleRowSelector = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleRowSelector", this.DisplayLayout.Override.BorderStyleRowSelector, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSpecialRowSeparator = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleSpecialRowSeparator", this.DisplayLayout.Override.BorderStyleSpecialRowSeparator, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryFooter = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleSummaryFooter", this.DisplayLayout.Override.BorderStyleSummaryFooter, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryFooterCaption = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleSummaryFooterCaption", this.DisplayLayout.Override.BorderStyleSummaryFooterCaption, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleSummaryValue = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleSummaryValue", this.DisplayLayout.Override.BorderStyleSummaryValue, bradavel.windows._Variables.static_LayoutNamespace);
            this.DisplayLayout.Override.BorderStyleTemplateAddRow = (Infragistics.Win.UIElementBorderStyle)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.BorderStyleTemplateAddRow", this.DisplayLayout.Override.BorderStyleTemplateAddRow, bradavel.windows._Variables.static_LayoutNamespace);
            // The alternate row colour is themed only when the flag is on. Otherwise
            // RowAlternateAppearance keeps the reset state set above.
            if (this.input_WithAlternateColor)
            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAlternateAppearance.BackColor", this.DisplayLayout.Override.RowAlternateAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAlternateAppearance.BackColor2", this.DisplayLayout.Override.RowAlternateAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAlternateAppearance.ForeColor", this.DisplayLayout.Override.RowAlternateAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAlternateAppearance.BorderColor", this.DisplayLayout.Override.RowAlternateAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAlternateAppearance.BorderColor2", this.DisplayLayout.Override.RowAlternateAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.RowAlternateAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.RowAlternateAppearance = v_appearance;
            }

            {
                // Each block below follows the same steps for one grid element: read five colours
                // with the current colour as fallback, add the font, then assign the new
                // Appearance. DisplayLayout.Appearance is not one of the Override appearances
                // reset above, so a missing key here falls back to the value from any earlier
                // SetLayout call.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Appearance.BackColor", this.DisplayLayout.Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Appearance.BackColor2", this.DisplayLayout.Appearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Appearance.ForeColor", this.DisplayLayout.Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Appearance.BorderColor", this.DisplayLayout.Appearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Appearance.BorderColor2", this.DisplayLayout.Appearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Appearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Appearance = v_appearance;
            }

            {
                // The Override blocks from here on read their fallbacks after ResetAppearances. A
                // missing key therefore gives the reset value, not an earlier theme.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.CellAppearance.BackColor", this.DisplayLayout.Override.CellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.CellAppearance.BackColor2", this.DisplayLayout.Override.CellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.CellAppearance.ForeColor", this.DisplayLayout.Override.CellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.CellAppearance.BorderColor", this.DisplayLayout.Override.CellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.CellAppearance.BorderColor2", this.DisplayLayout.Override.CellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.CellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.CellAppearance = v_appearance;
            }

            {
                // Selected cells include those selected by hover selection in MouseMove when
                // input_WithAutoCellSelect is on.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedCellAppearance.BackColor", this.DisplayLayout.Override.SelectedCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedCellAppearance.BackColor2", this.DisplayLayout.Override.SelectedCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedCellAppearance.ForeColor", this.DisplayLayout.Override.SelectedCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedCellAppearance.BorderColor", this.DisplayLayout.Override.SelectedCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedCellAppearance.BorderColor2", this.DisplayLayout.Override.SelectedCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.SelectedCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.SelectedCellAppearance = v_appearance;
            }

            {
                // The active cell is also set by hover selection in cell mode, which activates the
                // hovered cell.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellAppearance.BackColor", this.DisplayLayout.Override.ActiveCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellAppearance.BackColor2", this.DisplayLayout.Override.ActiveCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellAppearance.ForeColor", this.DisplayLayout.Override.ActiveCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellAppearance.BorderColor", this.DisplayLayout.Override.ActiveCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellAppearance.BorderColor2", this.DisplayLayout.Override.ActiveCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.ActiveCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.ActiveCellAppearance = v_appearance;
            }

            {
                // Edit-mode cells are the same state in which AfterEnterEditMode draws the custom
                // caret, so both apply to the cell being edited.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.EditCellAppearance.BackColor", this.DisplayLayout.Override.EditCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.EditCellAppearance.BackColor2", this.DisplayLayout.Override.EditCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.EditCellAppearance.ForeColor", this.DisplayLayout.Override.EditCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.EditCellAppearance.BorderColor", this.DisplayLayout.Override.EditCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.EditCellAppearance.BorderColor2", this.DisplayLayout.Override.EditCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.EditCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.EditCellAppearance = v_appearance;
            }

            {
                // This is the base appearance for every row. RowAlternateAppearance, themed
                // earlier only when input_WithAlternateColor is on, applies to alternate rows.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAppearance.BackColor", this.DisplayLayout.Override.RowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAppearance.BackColor2", this.DisplayLayout.Override.RowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAppearance.ForeColor", this.DisplayLayout.Override.RowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAppearance.BorderColor", this.DisplayLayout.Override.RowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowAppearance.BorderColor2", this.DisplayLayout.Override.RowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.RowAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.RowAppearance = v_appearance;
            }

            {
                // Selected rows include rows selected by clicks, by right clicks in MouseDown and
                // by hover selection in row mode.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedRowAppearance.BackColor", this.DisplayLayout.Override.SelectedRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedRowAppearance.BackColor2", this.DisplayLayout.Override.SelectedRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedRowAppearance.ForeColor", this.DisplayLayout.Override.SelectedRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedRowAppearance.BorderColor", this.DisplayLayout.Override.SelectedRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.SelectedRowAppearance.BorderColor2", this.DisplayLayout.Override.SelectedRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.SelectedRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.SelectedRowAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveRowAppearance.BackColor", this.DisplayLayout.Override.ActiveRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveRowAppearance.BackColor2", this.DisplayLayout.Override.ActiveRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveRowAppearance.ForeColor", this.DisplayLayout.Override.ActiveRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveRowAppearance.BorderColor", this.DisplayLayout.Override.ActiveRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveRowAppearance.BorderColor2", this.DisplayLayout.Override.ActiveRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.ActiveRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.ActiveRowAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.HeaderAppearance.BackColor", this.DisplayLayout.Override.HeaderAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.HeaderAppearance.BackColor2", this.DisplayLayout.Override.HeaderAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.HeaderAppearance.ForeColor", this.DisplayLayout.Override.HeaderAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.HeaderAppearance.BorderColor", this.DisplayLayout.Override.HeaderAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.HeaderAppearance.BorderColor2", this.DisplayLayout.Override.HeaderAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.HeaderAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.HeaderAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FixedHeaderAppearance.BackColor", this.DisplayLayout.Override.FixedHeaderAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FixedHeaderAppearance.BackColor2", this.DisplayLayout.Override.FixedHeaderAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FixedHeaderAppearance.ForeColor", this.DisplayLayout.Override.FixedHeaderAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FixedHeaderAppearance.BorderColor", this.DisplayLayout.Override.FixedHeaderAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FixedHeaderAppearance.BorderColor2", this.DisplayLayout.Override.FixedHeaderAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.FixedHeaderAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.FixedHeaderAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BackColor", this.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BackColor2", this.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.ForeColor", this.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BorderColor", this.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BorderColor2", this.DisplayLayout.Override.ActiveCellColumnHeaderAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.ActiveCellColumnHeaderAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.ActiveCellColumnHeaderAppearance = v_appearance;
            }

            {
                // Row selectors are visible only when input_WithRowSelectors or
                // input_WithColumnChooser turned them on, but their appearance is themed in every
                // case.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSelectorAppearance.BackColor", this.DisplayLayout.Override.RowSelectorAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSelectorAppearance.BackColor2", this.DisplayLayout.Override.RowSelectorAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSelectorAppearance.ForeColor", this.DisplayLayout.Override.RowSelectorAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSelectorAppearance.BorderColor", this.DisplayLayout.Override.RowSelectorAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.RowSelectorAppearance.BorderColor2", this.DisplayLayout.Override.RowSelectorAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.RowSelectorAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.RowSelectorAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor2", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellRowSelectorAppearance.ForeColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor2", this.DisplayLayout.Override.ActiveCellRowSelectorAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.ActiveCellRowSelectorAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.ActiveCellRowSelectorAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowAppearance.BackColor", this.DisplayLayout.Override.AddRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowAppearance.BackColor2", this.DisplayLayout.Override.AddRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowAppearance.ForeColor", this.DisplayLayout.Override.AddRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowAppearance.BorderColor", this.DisplayLayout.Override.AddRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowAppearance.BorderColor2", this.DisplayLayout.Override.AddRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.AddRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.AddRowAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowCellAppearance.BackColor", this.DisplayLayout.Override.AddRowCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowCellAppearance.BackColor2", this.DisplayLayout.Override.AddRowCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowCellAppearance.ForeColor", this.DisplayLayout.Override.AddRowCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowCellAppearance.BorderColor", this.DisplayLayout.Override.AddRowCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.AddRowCellAppearance.BorderColor2", this.DisplayLayout.Override.AddRowCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.AddRowCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.AddRowCellAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowPromptAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowPromptAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.TemplateAddRowPromptAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.TemplateAddRowPromptAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.TemplateAddRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.TemplateAddRowAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor2", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowCellAppearance.ForeColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor2", this.DisplayLayout.Override.TemplateAddRowCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.TemplateAddRowCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.TemplateAddRowCellAppearance = v_appearance;
            }

            {
                // The filter-row blocks are themed whether or not input_WithFilterRow turned the
                // filter row on.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowAppearance.BackColor", this.DisplayLayout.Override.FilterRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowAppearance.BackColor2", this.DisplayLayout.Override.FilterRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowAppearance.ForeColor", this.DisplayLayout.Override.FilterRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowAppearance.BorderColor", this.DisplayLayout.Override.FilterRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowAppearance.BorderColor2", this.DisplayLayout.Override.FilterRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.FilterRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.FilterRowAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterCellAppearance.BackColor", this.DisplayLayout.Override.FilterCellAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterCellAppearance.BackColor2", this.DisplayLayout.Override.FilterCellAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterCellAppearance.ForeColor", this.DisplayLayout.Override.FilterCellAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterCellAppearance.BorderColor", this.DisplayLayout.Override.FilterCellAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterCellAppearance.BorderColor2", this.DisplayLayout.Override.FilterCellAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.FilterCellAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.FilterCellAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterClearButtonAppearance.BackColor", this.DisplayLayout.Override.FilterClearButtonAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterClearButtonAppearance.BackColor2", this.DisplayLayout.Override.FilterClearButtonAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterClearButtonAppearance.ForeColor", this.DisplayLayout.Override.FilterClearButtonAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterClearButtonAppearance.BorderColor", this.DisplayLayout.Override.FilterClearButtonAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterClearButtonAppearance.BorderColor2", this.DisplayLayout.Override.FilterClearButtonAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.FilterClearButtonAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.FilterClearButtonAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowSelectorAppearance.BackColor", this.DisplayLayout.Override.FilterRowSelectorAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowSelectorAppearance.BackColor2", this.DisplayLayout.Override.FilterRowSelectorAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowSelectorAppearance.ForeColor", this.DisplayLayout.Override.FilterRowSelectorAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowSelectorAppearance.BorderColor", this.DisplayLayout.Override.FilterRowSelectorAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.FilterRowSelectorAppearance.BorderColor2", this.DisplayLayout.Override.FilterRowSelectorAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.FilterRowSelectorAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.FilterRowSelectorAppearance = v_appearance;
            }

            {
                // Group-by rows appear when rows are grouped, for example by dragging a header
                // into the group-by box shown through input_WithGroupByBox.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowAppearance.BackColor", this.DisplayLayout.Override.GroupByRowAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowAppearance.BackColor2", this.DisplayLayout.Override.GroupByRowAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowAppearance.ForeColor", this.DisplayLayout.Override.GroupByRowAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowAppearance.BorderColor", this.DisplayLayout.Override.GroupByRowAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowAppearance.BorderColor2", this.DisplayLayout.Override.GroupByRowAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.GroupByRowAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.GroupByRowAppearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowConnectorAppearance.BackColor", this.DisplayLayout.Override.GroupByRowConnectorAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowConnectorAppearance.BackColor2", this.DisplayLayout.Override.GroupByRowConnectorAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowConnectorAppearance.ForeColor", this.DisplayLayout.Override.GroupByRowConnectorAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowConnectorAppearance.BorderColor", this.DisplayLayout.Override.GroupByRowConnectorAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.Override.GroupByRowConnectorAppearance.BorderColor2", this.DisplayLayout.Override.GroupByRowConnectorAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.Override.GroupByRowConnectorAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.Override.GroupByRowConnectorAppearance = v_appearance;
            }

            {
                // The group-by box appearances are also outside the reset Override. They are
                // themed even while the box is hidden.
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.Appearance.BackColor", this.DisplayLayout.GroupByBox.Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.Appearance.BackColor2", this.DisplayLayout.GroupByBox.Appearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.Appearance.ForeColor", this.DisplayLayout.GroupByBox.Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.Appearance.BorderColor", this.DisplayLayout.GroupByBox.Appearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.Appearance.BorderColor2", this.DisplayLayout.GroupByBox.Appearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.GroupByBox.Appearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.GroupByBox.Appearance = v_appearance;
            }

            {
                Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.PromptAppearance.BackColor", this.DisplayLayout.GroupByBox.PromptAppearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.PromptAppearance.BackColor2", this.DisplayLayout.GroupByBox.PromptAppearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.PromptAppearance.ForeColor", this.DisplayLayout.GroupByBox.PromptAppearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.PromptAppearance.BorderColor", this.DisplayLayout.GroupByBox.PromptAppearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.GroupByBox.PromptAppearance.BorderColor2", this.DisplayLayout.GroupByBox.PromptAppearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.GroupByBox.PromptAppearance", bradavel.windows._Variables.static_LayoutNamespace);
                this.DisplayLayout.GroupByBox.PromptAppearance = v_appearance;
            }

            // Value lists are themed only on band 0 columns, and only for columns that have one.
            // The cast assumes each one is a ValueList. A column bound to another IValueList type
            // throws here.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn p_column in this.DisplayLayout.Bands[0].Columns)
            {
                // Columns without a value list are skipped. Every themed list reads the same store
                // keys, so all value lists in band 0 get the same look.
                if (p_column.ValueList != null)
                {
                    Infragistics.Win.Appearance v_appearance = new Infragistics.Win.Appearance();
                    v_appearance.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.ValueList.Appearance.BackColor", ((Infragistics.Win.ValueList)p_column.ValueList).Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                    v_appearance.BackColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.ValueList.Appearance.BackColor2", ((Infragistics.Win.ValueList)p_column.ValueList).Appearance.BackColor2, bradavel.windows._Variables.static_LayoutNamespace);
                    v_appearance.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.ValueList.Appearance.ForeColor", ((Infragistics.Win.ValueList)p_column.ValueList).Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    v_appearance.BorderColor = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.ValueList.Appearance.BorderColor", ((Infragistics.Win.ValueList)p_column.ValueList).Appearance.BorderColor, bradavel.windows._Variables.static_LayoutNamespace);
                    v_appearance.BorderColor2 = (System.Drawing.Color)private_clsLayout.GetLayout("ctlGrid.DisplayLayout.ValueList.Appearance.BorderColor2", ((Infragistics.Win.ValueList)p_column.ValueList).Appearance.BorderColor2, bradavel.windows._Variables.static_LayoutNamespace);
                    private_clsLayout.SetFont(ref v_appearance, "ctlGrid.DisplayLayout.ValueList.Appearance", bradavel.windows._Variables.static_LayoutNamespace);
                    ((Infragistics.Win.ValueList)p_column.ValueList).Appearance = v_appearance;
                }
            }
        }

        /// <summary>
        /// Quotes one field for the semicolon-separated CSV written by ExportData. A value that
        /// contains a semicolon, a double quote, a carriage return or a line feed is wrapped in
        /// quotes, with each inner quote doubled. For example a;"b" becomes "a;""b""". Other values
        /// are returned unchanged. A null argument throws at the first IndexOf.
        /// </summary>
        private static string QuoteCsvValue(string _Value)
        {
            if (_Value.IndexOf(';') >= 0 || _Value.IndexOf('"') >= 0 || _Value.IndexOf('\r') >= 0 || _Value.IndexOf('\n') >= 0)
            {
                // Inner quotes are doubled before the outer pair is added, so only the two
                // wrapping quotes stay single.
                return "\"" + _Value.Replace("\"", "\"\"") + "\"";
            }

            return _Value;
        }

        /// <summary>
        /// The type is compared without regard to case. Types other than CSV and WORD do nothing
        /// except reset the cursor.
        /// </summary>
        public void ExportData(string _PathFile, string _Type)
        {
            // Builds one output line at a time. It is cleared after each WriteLine, so lines do
            // not run together.
            string v_String = "";
            // A null _Type throws here, before any file is touched or the cursor changes.
            switch (_Type.ToUpper())
            {
                case "CSV":

                    // Nothing is written and an existing file is kept when the grid has no rows.
                    // When rows exist, the old file is deleted first so that CreateText starts
                    // from an empty file.
                    if (this.Rows.Count > 0)
                    {
                        // The wait cursor is set only when there is something to write. An empty
                        // grid leaves the cursor as it was until the reset at the end.
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                        if (System.IO.File.Exists(_PathFile)) { System.IO.File.Delete(_PathFile); }
                        // File.CreateText writes UTF-8 without a byte order mark. A folder in
                        // _PathFile that does not exist makes it throw DirectoryNotFoundException.
                        System.IO.StreamWriter v_Stream = System.IO.File.CreateText(_PathFile);
                        // Header names are the columns' string forms in band 0 order. Hidden
                        // columns are included here, unlike in Copy.
                        foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn p_Column in this.DisplayLayout.Bands[0].Columns)
                        {
                            // Fields are separated by semicolons. The trailing separator is cut
                            // off before each line is written.
                            v_String = v_String + p_Column.ToString() + ";";
                        }

                        // For columns Id and Name the built string is "Id;Name;", and the line
                        // written is "Id;Name". A band with no columns leaves the string empty,
                        // and then Substring(0, -1) throws.
                        v_Stream.WriteLine(v_String.Substring(0, v_String.Length - 1));
                        v_String = "";
                        // Data lines come from the selected rows, so a grid with rows but no
                        // selection gives a file with only the header line.
                        for (int r = 0; r < this.Selected.Rows.Count; r++)
                        {
                            // Rows are written in the order of the Selected.Rows collection. Cells
                            // are taken by position, using band 0 column indexes, from each
                            // selected row.
                            for (int j = 0; j < this.DisplayLayout.Bands[0].Columns.Count; j++)
                            {
                                // Cells are read by index in band column order. A null cell value
                                // throws here.
                                v_String = v_String + QuoteCsvValue(this.Selected.Rows[r].Cells[j].Value.ToString()) + ";";
                            }

                            // The same trailing-separator trim as the header. For cells 1 and a;b
                            // the line written is 1;"a;b".
                            v_Stream.WriteLine(v_String.Substring(0, v_String.Length - 1));
                            v_String = "";
                        }

                        // Close flushes the buffered text to disk and releases the file.
                        v_Stream.Close();
                    }

                    break;

                case "WORD":

                    // As in the CSV branch, an empty grid leaves any existing file alone and
                    // writes nothing.
                    if (this.Rows.Count > 0)
                    {
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                        if (System.IO.File.Exists(_PathFile)) { System.IO.File.Delete(_PathFile); }
                        System.IO.StreamWriter v_Stream = System.IO.File.CreateText(_PathFile);
                        foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn p_Column in this.DisplayLayout.Bands[0].Columns)
                        {
                            // The Word export writes plain tab-separated text into the .doc file.
                            // Each line keeps its trailing tab.
                            v_String = v_String + p_Column.ToString() + (char)9;
                        }

                        // No Substring trim is done here, so a band with no columns writes an
                        // empty line instead of throwing as the CSV branch does.
                        v_Stream.WriteLine(v_String);
                        v_String = "";
                        for (int r = 0; r < this.Selected.Rows.Count; r++)
                        {
                            for (int j = 0; j < this.DisplayLayout.Bands[0].Columns.Count; j++)
                            {
                                // Values are written in their ToString form. A null cell value
                                // throws, as in the CSV branch.
                                v_String = v_String + this.Selected.Rows[r].Cells[j].Value.ToString() + (char)9;
                            }

                            v_Stream.WriteLine(v_String);
                            v_String = "";
                        }

                        v_Stream.Close();
                    }

                    break;
            }

            // Runs after either branch, and for unknown types too.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        /// <summary>
        /// Rebuilds the copy buffer from the current selection. The result is a DataTable whose
        /// columns match the visible band 0 columns and their data types, with one DataRow per
        /// selected row.
        /// </summary>
        private void ToolStripMenuItem_CopySelectedRows_Click(object sender, System.EventArgs e)
        {
            // The buffer is fully reset, both rows and columns, so that a copy from a different
            // column set does not mix with earlier data.
            private_DataTable_CopyPaste.Rows.Clear();
            private_DataTable_CopyPaste.Columns.Clear();
            private_DataTable_CopyPaste.Clear();
            private_DataTable_CopyPaste.TableName = "CopyPaste";
            foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn v_column in this.DisplayLayout.Bands[0].Columns)
            {
                // Hidden columns are left out of both the buffer schema and the row values. Paste
                // therefore fills only the columns that were visible at copy time.
                if (v_column.Hidden == false)
                {
                    // Buffer columns are named after the grid column's string form. Paste looks up
                    // grid cells by that same name, so the two must agree.
                    private_DataTable_CopyPaste.Columns.Add(v_column.ToString(), v_column.DataType);
                }
            }

            // With nothing selected, the buffer ends up with columns but no rows, so MouseDown
            // disables Paste on the next right click.
            foreach (Infragistics.Win.UltraWinGrid.UltraGridRow v_row in this.Selected.Rows)
            {
                System.Data.DataRow v_DataRow = private_DataTable_CopyPaste.NewRow();
                foreach (Infragistics.Win.UltraWinGrid.UltraGridColumn v_Column in this.DisplayLayout.Bands[0].Columns)
                {
                    if (v_Column.Hidden == false)
                    {
                        v_DataRow[v_Column.ToString()] = v_row.Cells[v_Column].Value;
                    }
                }

                private_DataTable_CopyPaste.Rows.Add(v_DataRow);
            }
        }

        /// <summary>
        /// Adds each buffered row as a new row at band level and fills only the columns found in
        /// the buffer. Grid columns missing from the buffer keep the new row's default values.
        /// </summary>
        private void ToolStripMenuItem_PasteRows_Click(object sender, System.EventArgs e)
        {
            // Paste does nothing on an empty buffer.
            if (private_DataTable_CopyPaste.Rows.Count > 0)
            {
                // ActiveRow is null when no row has been activated, and the add-row check is then
                // skipped.
                if (this.ActiveRow != null)
                {
                    // An open add-row is cancelled first. Otherwise AddNew would start a second
                    // new row while the first is still pending.
                    if (this.ActiveRow.IsAddRow)
                    {
                        // CancelUpdate throws away the values typed into the pending add-row.
                        this.ActiveRow.CancelUpdate();
                    }
                }

                foreach (System.Data.DataRow v_DataRow in private_DataTable_CopyPaste.Rows)
                {
                    // AddNew on the band adds a row and makes it the ActiveRow, which the cell
                    // lookups below depend on.
                    this.Rows.Band.AddNew();
                    foreach (System.Data.DataColumn v_DataColumn in private_DataTable_CopyPaste.Columns)
                    {
                        // Each value is set through the active cell, so the grid treats it as an
                        // edit. The value is passed as a string and is converted back to the
                        // column type by the grid.
                        this.ActiveCell = this.ActiveRow.Cells[v_DataColumn.ColumnName];
                        // A DBNull buffer value becomes an empty string through ToString. The cell
                        // lookup uses the buffer's column names, so it fails if a grid column was
                        // removed or renamed between Copy and Paste.
                        this.ActiveCell.Value = v_DataRow[v_DataColumn].ToString();
                    }

                    // Each row is committed before the next AddNew, so every pasted row becomes a
                    // separate row in the data source.
                    this.ActiveRow.Update();
                }
            }
        }

        /// <summary>
        /// The copy handler reads neither its sender nor its event arguments, so passing null for
        /// both does not change what it does.
        /// </summary>
        private void ToolStripMenuItem_DeleteRows_Click(object sender, System.EventArgs e)
        {
            // Delete copies first, so deleted rows can be pasted back. The argument true asks the
            // grid to show its delete confirmation.
            this.ToolStripMenuItem_CopySelectedRows_Click(null, null);
            // If the user turns down the confirmation, the rows stay, but the buffer has already
            // been overwritten by the copy.
            this.DeleteSelectedRows(true);
        }

        /// <summary>
        /// Asks for an .xls target, starting in the folder remembered for this grid and menu item,
        /// exports the whole grid and stores the chosen folder. The sender must be a
        /// ToolStripMenuItem, because its Name is part of the key. For a grid named ctlGrid1 the
        /// key is ctlGrid1.ToolStripMenuItem_Exports_ToExcel.InitialDirectory.
        /// </summary>
        private void ToolStripMenuItem_Exports_ToExcel_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDialog_ctlFileUpload = new System.Windows.Forms.SaveFileDialog();
            // The last folder is stored per grid name and menu item name. Each export type
            // therefore remembers its own folder, and the key has no form prefix. Grids with the
            // same name on different forms share it.
            if (private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
            }
            else
            {
                // With no stored folder, the dialog opens at the root of drive C.
                saveFileDialog_ctlFileUpload.InitialDirectory = "c:\\";
            }

            // The display part of the filter joins a fixed prefix with the translated word for
            // files. The part after the bar limits the list to *.xls.
            saveFileDialog_ctlFileUpload.Filter = "Excel " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.xls)|*.xls";
            saveFileDialog_ctlFileUpload.FilterIndex = 1;
            // RestoreDirectory puts the process's current directory back after the dialog closes,
            // so picking a folder does not change relative paths used elsewhere.
            saveFileDialog_ctlFileUpload.RestoreDirectory = true;
            if (saveFileDialog_ctlFileUpload.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                // The Excel exporter writes the grid as it is displayed, not the
                // selected-rows-only output that ExportData produces.
                ctlGridExcelExporter.Export(this, saveFileDialog_ctlFileUpload.FileName);
                // The folder is saved only after a successful export. If Export throws, the stored
                // folder stays as it was.
                private_clsSettings.SetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(saveFileDialog_ctlFileUpload.FileName));
            }

            // Runs whether the dialog was confirmed or cancelled.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        /// <summary>
        /// Same dialog flow as the .xls export, but the file is written by ExportData with type
        /// WORD, so only the selected rows of band 0 are written.
        /// </summary>
        private void ToolStripMenuItem_Exports_ToWord_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDialog_ctlFileUpload = new System.Windows.Forms.SaveFileDialog();
            if (private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
            }
            else
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = "c:\\";
            }

            saveFileDialog_ctlFileUpload.Filter = "WORD " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.doc)|*.doc";
            saveFileDialog_ctlFileUpload.FilterIndex = 1;
            saveFileDialog_ctlFileUpload.RestoreDirectory = true;
            if (saveFileDialog_ctlFileUpload.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                this.ExportData(saveFileDialog_ctlFileUpload.FileName, "WORD");
                // The folder is stored even when ExportData wrote nothing because the grid had no
                // rows.
                private_clsSettings.SetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(saveFileDialog_ctlFileUpload.FileName));
            }

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        /// <summary>
        /// Same dialog flow as the other exports. The output goes through the shared document
        /// exporter in PDF format.
        /// </summary>
        private void ToolStripMenuItem_Exports_ToPDF_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDialog_ctlFileUpload = new System.Windows.Forms.SaveFileDialog();
            if (private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
            }
            else
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = "c:\\";
            }

            saveFileDialog_ctlFileUpload.Filter = "PDF " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.pdf)|*.pdf";
            saveFileDialog_ctlFileUpload.FilterIndex = 1;
            saveFileDialog_ctlFileUpload.RestoreDirectory = true;
            if (saveFileDialog_ctlFileUpload.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                // The exporter receives the grid itself, so the output is not limited to the
                // selected rows the way ExportData is.
                ctlGridDocumentExporter.Export(this, saveFileDialog_ctlFileUpload.FileName, Infragistics.Win.UltraWinGrid.DocumentExport.GridExportFileFormat.PDF);
                private_clsSettings.SetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(saveFileDialog_ctlFileUpload.FileName));
            }

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        /// <summary>
        /// The same as the PDF handler except for the file filter and the format value passed to
        /// Export.
        /// </summary>
        private void ToolStripMenuItem_Exports_ToXPS_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDialog_ctlFileUpload = new System.Windows.Forms.SaveFileDialog();
            if (private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
            }
            else
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = "c:\\";
            }

            saveFileDialog_ctlFileUpload.Filter = "XPS " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.xps)|*.xps";
            saveFileDialog_ctlFileUpload.FilterIndex = 1;
            saveFileDialog_ctlFileUpload.RestoreDirectory = true;
            if (saveFileDialog_ctlFileUpload.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                ctlGridDocumentExporter.Export(this, saveFileDialog_ctlFileUpload.FileName, Infragistics.Win.UltraWinGrid.DocumentExport.GridExportFileFormat.XPS);
                private_clsSettings.SetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(saveFileDialog_ctlFileUpload.FileName));
            }

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        /// <summary>
        /// Same dialog flow. The file is written by ExportData with type CSV, so it holds the
        /// header line and the selected rows of band 0.
        /// </summary>
        private void ToolStripMenuItem_Exports_ToCSV_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDialog_ctlFileUpload = new System.Windows.Forms.SaveFileDialog();
            if (private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
            }
            else
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = "c:\\";
            }

            saveFileDialog_ctlFileUpload.Filter = "CSV " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.csv)|*.csv";
            saveFileDialog_ctlFileUpload.FilterIndex = 1;
            saveFileDialog_ctlFileUpload.RestoreDirectory = true;
            if (saveFileDialog_ctlFileUpload.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                this.ExportData(saveFileDialog_ctlFileUpload.FileName, "CSV");
                // As with .doc, the folder is stored even if the grid had no rows and no file was
                // written.
                private_clsSettings.SetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(saveFileDialog_ctlFileUpload.FileName));
            }

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }

        /// <summary>
        /// Writes the bound DataTable to an XML data file and a separate schema file, then stores
        /// the chosen folder.
        /// </summary>
        private void ToolStripMenuItem_Exports_ToXML_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.SaveFileDialog saveFileDialog_ctlFileUpload = new System.Windows.Forms.SaveFileDialog();
            if (private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString() != "")
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = private_clsSettings.GetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory").ToString();
            }
            else
            {
                saveFileDialog_ctlFileUpload.InitialDirectory = "c:\\";
            }

            saveFileDialog_ctlFileUpload.Filter = "XML " + private_clsLanguages.GetText("global.Files", bradavel.foundation._Variables.static_LanguageNamespace, "Files") + " (*.xml)|*.xml";
            saveFileDialog_ctlFileUpload.FilterIndex = 1;
            saveFileDialog_ctlFileUpload.RestoreDirectory = true;
            if (saveFileDialog_ctlFileUpload.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                // A copy of the bound table is added to this new DataSet, because a DataTable can
                // belong to only one DataSet and the bound table may already belong to another.
                System.Data.DataSet p_DataSet = new System.Data.DataSet();
                // The XML export bypasses the grid and writes a copy of the bound DataTable. A
                // DataSource of any other type throws InvalidCastException here. The schema goes
                // to a second file named after the data file with ".xsd" appended, for example
                // "data.xml.xsd".
                p_DataSet.Tables.Add(((System.Data.DataTable)this.DataSource).Copy());
                // WriteXml with only a file name writes the rows without an inline schema, so the
                // schema is written separately next.
                p_DataSet.WriteXml(saveFileDialog_ctlFileUpload.FileName);
                p_DataSet.WriteXmlSchema(saveFileDialog_ctlFileUpload.FileName + ".xsd");
                // Stored only after both files have been written. An exception in either write
                // leaves the previous folder in place.
                private_clsSettings.SetSetting("string", this.Name + "." + ((System.Windows.Forms.ToolStripMenuItem)sender).Name + ".InitialDirectory", System.IO.Path.GetDirectoryName(saveFileDialog_ctlFileUpload.FileName));
            }

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }
    }
}
