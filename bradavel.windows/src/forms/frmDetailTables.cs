/*
 * Edits a set of detail-key tables through editable online grids: a grid of detail keys in the
 * upper split panel and three tabbed grids (texts, values, details) below, each filtered by the
 * active key. Load applies texts and layout, calls Initialize on input_clsDetailTables and fills
 * the key grid. Shown restores the stored splitter distance, ends the wait state and only then
 * marks the form as loaded. Activating a key row caches its ID and reloads the three child grids.
 * Their InitializeRow handlers then default the foreign-key column to that cached ID and hide it.
 */
#region USING

using System;
using System.Data;
using System.Windows.Forms;

using bradavel.windows.messaging;
using bradavel.windows.controls.grids;
using bradavel.windows.valuelists;
using bradavel.languages.foundation;
using bradavel.foundation;
using bradavel.foundation.settings;
using bradavel.data.detailtables;

#endregion

namespace bradavel.windows.forms
{
public partial class frmDetailTables : bradavel.windows.forms.foundation.frmStandard
{
#region DECLARATIONS

	clsLanguages private_clsLanguages = new clsLanguages();
	bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
	clsSettings private_clsSettings = new clsSettings();

	/// <summary>
	/// Guards the splitter handler, so splitter moves before Shown finishes, including the restore,
	/// are not written back to the settings.
	/// </summary>
	private bool private_IsLoaded = false;
	/// <summary>
	/// Cached by AfterRowActivate and read by the child InitializeRow handlers as the default
	/// foreign key; it stays 0 until a key row with an ID is activated.
	/// </summary>
	private int private_SelectedDetailKeyID = 0;

	/// <summary>
	/// Public so a caller can supply its own instance before the form loads; Load calls
	/// Initialize(true) on whatever instance is here at that point.
	/// </summary>
	public clsDetailTables input_clsDetailTables = new clsDetailTables(bradavel.languages.foundation._Variables.static_currentCulture);

#endregion

#region CONSTRUCTORS/DESTRUCTORS

	public frmDetailTables()
	{
		InitializeComponent();
	
		// Both buttons come from the frmStandard base; SetLayout hides the left one, and the right
		// one closes the form.
		this.ctlButton_Left.Click +=new EventHandler(this.ctlButton_Left_Click);
		this.ctlButton_Right.Click +=new EventHandler(this.ctlButton_Right_Click);
	}
#endregion

#region FORM EVENT HANDLER

	private void frmDetailTables_Load(object sender, EventArgs e)
	{
		try
		{
			if (this.input_WithSetTexts == true) { this.SetTexts(); }

			// The wait cursor and WaitStart begun here are ended in frmDetailTables_Shown, not in
			// this method.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			this.WaitStart(this.private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

			this.SetLayout();

			// Called before Load_DetailKeys, whose grid setup and InitializeRow handlers read this
			// object's table names, column names and data tables.
			this.input_clsDetailTables.Initialize(true);

			this.Load_DetailKeys();
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	private void frmDetailTables_Shown(object sender, EventArgs e)
	{
		try
		{
			try
			{
				// The setting is stored as text, and an empty string means nothing was saved. For
				// example, a stored "200" places the splitter 200 pixels from the top of the
				// 380-pixel container. A non-numeric value raises FormatException, which only the
				// outer handler catches.
				if (this.private_clsSettings.GetSetting("string","bradavel.windows.forms.frmDetailTables.splitContainer_DetailTables.SplitterDistance").ToString() != "") { this.splitContainer_DetailTables.SplitterDistance = System.Convert.ToInt32(this.private_clsSettings.GetSetting("string", "bradavel.windows.forms.frmDetailTables.splitContainer_DetailTables.SplitterDistance").ToString()); }
			}
			catch (ArgumentOutOfRangeException)
			{
			}
			catch (InvalidOperationException)
			{
			}

			// This ends the wait state started in Load. A stored distance that does not fit the
			// container is ignored, so these lines still run.
			this.WaitStop();
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

			// Set last, after the restore above, so the SplitterMoved handler starts saving only
			// user moves.
			this.private_IsLoaded = true;
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}

	}

	private void frmDetailTables_FormClosing(object sender, FormClosingEventArgs e)
	{
		try
		{

		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}
#endregion

#region BUTTON EVENT HANDLER

private void ctlButton_Left_Click(object sender, EventArgs e)
{
	try
	{
	}
	catch (Exception ex)
	{
		clsMessaging.ShowError(ex, this);
	}
}

private void ctlButton_Right_Click(object sender, EventArgs e)
{
	try
	{
		this.Close();
	}
	catch (Exception ex)
	{
		clsMessaging.ShowError(ex, this);
	}
}
#endregion

#region OWN EVENT HANDLER

	/// <summary>
	/// Re-applies the translated texts under the same input_WithSetTexts condition that Load uses.
	/// </summary>
	protected void clsLanguages_LanguageChanged()
	{
		try
		{
			if (this.input_WithSetTexts == true) { this.SetTexts(); }
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	/// <summary>
	/// Load_DetailKeys also clears the three child grids, so they stay empty until a key row is
	/// activated again.
	/// </summary>
	private void clsLogin_ContextSwitched()
	{
		try
		{
			this.Load_DetailKeys();
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}

	}

#endregion

#region CONTROL EVENT HANDLER

	private void splitContainer_DetailTables_SplitterMoved(object sender, SplitterEventArgs e)
	{
		try
		{
			// Writes under the same key that Shown reads; dragging the splitter to 150 stores
			// "150".
			if (this.private_IsLoaded == true) { this.private_clsSettings.SetSetting("string", "bradavel.windows.forms.frmDetailTables.splitContainer_DetailTables.SplitterDistance", this.splitContainer_DetailTables.SplitterDistance.ToString()); }
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	private void ctlGridOnline_DetailKeys_AfterRowActivate(object sender, EventArgs e)
	{
		try
		{
			// Column names in clsDetailTables are stored with square brackets, so the brackets are
			// removed before a name is used as a grid cell key. The ID is cached because the three
			// InitializeRow handlers below read it as the default foreign key for new rows. The add
			// row and a key row not saved yet have no ID, and nothing to load.
			if (this.ctlGridOnline_DetailKeys.ActiveRow.Cells[this.input_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].Value.ToString() == "") { return; }
			// For an ID cell holding 12, all three child grids are reloaded with their foreign-key
			// column filtered to 12.
			this.private_SelectedDetailKeyID = System.Convert.ToInt32(this.ctlGridOnline_DetailKeys.ActiveRow.Cells[this.input_clsDetailTables.input_DetailKeys_Column_ID.Replace("[", "").Replace("]", "")].Value.ToString());
			this.Load_DetailKeyTexts(this.private_SelectedDetailKeyID);
			this.Load_DetailKeyValues(this.private_SelectedDetailKeyID);
			this.Load_Details(this.private_SelectedDetailKeyID);

			// Reverses SetLayout, which hides the tabs until a key row that has an ID is
			// activated.
			this.ctlTabControl_DetailTables.Visible = true;
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	private void ctlGridOnline_DetailKeys_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
	{
		try
		{
			// A new value list is built for every row. GetDataTypes returns null when there are no
			// data types, which leaves the cell without a dropdown.
			e.Row.Cells[this.input_clsDetailTables.input_DetailKeys_Column_FK_DataType.Replace("[", "").Replace("]", "")].ValueList = this.GetDataTypes();
			e.Row.Cells[this.input_clsDetailTables.input_DetailKeys_Column_Template.Replace("[", "").Replace("]", "")].ValueList = new bradavel.windows.valuelists.clsValueLists().GetGridTemplates();
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	private void ctlGridOnline_DetailKeyTexts_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
	{
		try
		{
			// DefaultCellValue is set on the column, not the cell, so rows added in this grid take
			// the currently cached key ID. The column is hidden because the active key row decides
			// its value.
			e.Row.Cells[this.input_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Column.DefaultCellValue = this.private_SelectedDetailKeyID;
			e.Row.Cells[this.input_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Column.Hidden = true;
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	private void ctlGridOnline_DetailKeyValues_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
	{
		try
		{
			// Same rule as the texts grid: new value rows default to the cached key ID, and the
			// foreign-key column is hidden.
			e.Row.Cells[this.input_clsDetailTables.input_DetailKeyValues_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Column.DefaultCellValue = this.private_SelectedDetailKeyID;
			e.Row.Cells[this.input_clsDetailTables.input_DetailKeyValues_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Column.Hidden = true;
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	private void ctlGridOnline_Details_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
	{
		try
		{
			// Same defaulting and hiding as the other child grids, with a Parent dropdown added
			// below.
			e.Row.Cells[this.input_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Column.DefaultCellValue = this.private_SelectedDetailKeyID;
			e.Row.Cells[this.input_clsDetailTables.input_Details_Column_FK_DetailKey.Replace("[", "").Replace("]", "")].Column.Hidden = true;

			// GetParent returns null when the parent table has no rows, leaving the cell as a
			// plain value.
			e.Row.Cells[this.input_clsDetailTables.input_Details_Column_FK_Parent.Replace("[", "").Replace("]", "")].ValueList = this.GetParent();
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}
#endregion

#region OWN METHODS

	/// <summary>
	/// The tab control is hidden here and only shown by AfterRowActivate, so no empty child grids
	/// appear before a key is chosen.
	/// </summary>
	protected void SetLayout()
	{
		try
		{
			this.ctlButton_Left.Visible = false;
			
			this.ctlTabControl_DetailTables.SetLayout();

			this.ctlTabControl_DetailTables.MinTabWidth = 100;

			this.ctlTabControl_DetailTables.Visible = false;
		}
		catch (Exception e)
		{
			clsMessaging.ShowError(e, this);
		}
	}

	/// <summary>
	/// Tabs are matched by the Key strings set in the designer ("Texts", "Values", "Details"), so
	/// renaming a tab key stops its text from being set here.
	/// </summary>
	public void SetTexts()
	{
		try
		{

			this.ctlButton_Right.Text = this.private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");

			foreach (Infragistics.Win.UltraWinTabControl.UltraTab ofoundUltraTab in this.ctlTabControl_DetailTables.Tabs)
			{
				if (ofoundUltraTab.Key == "Texts") { ofoundUltraTab.Text = this.private_clsLanguages.GetText("global.Texts", bradavel.foundation._Variables.static_LanguageNamespace, "Texts"); }
				if (ofoundUltraTab.Key == "Values") { ofoundUltraTab.Text = this.private_clsLanguages.GetText("global.Values", bradavel.foundation._Variables.static_LanguageNamespace, "Values"); }
				// The Details caption uses the table name without brackets. For a table "[Items]",
				// the text key is "global.Items" and the fallback text is "Items".
				if (ofoundUltraTab.Key == "Details") { ofoundUltraTab.Text = this.private_clsLanguages.GetText("global." + this.input_clsDetailTables.input_Details_Table.Replace("[", "").Replace("]", ""), bradavel.foundation._Variables.static_LanguageNamespace, this.input_clsDetailTables.input_Details_Table.Replace("[", "").Replace("]", "")); }
			}
		}
		catch (Exception ex)
		{
			clsMessaging.ShowError(ex, this);
		}
	}

	/// <summary>
	/// Clearing all four data sources first keeps the child grids from showing rows of a previously
	/// selected key. The key grid gets no input_WHERE here.
	/// </summary>
	private void Load_DetailKeys()
	{
		try
		{
			this.ctlGridOnline_DetailKeys.DataSource = null;
			this.ctlGridOnline_DetailKeyTexts.DataSource = null;
			this.ctlGridOnline_DetailKeyValues.DataSource = null;
			this.ctlGridOnline_Details.DataSource = null;

			this.ctlGridOnline_DetailKeys.input_Database = this.input_clsDetailTables.input_Database;
			this.ctlGridOnline_DetailKeys.input_Schema = this.input_clsDetailTables.input_Schema;
			this.ctlGridOnline_DetailKeys.input_Table = this.input_clsDetailTables.input_DetailKeys_Table;
			this.ctlGridOnline_DetailKeys.input_clsData = this.input_clsDetailTables.input_clsData;
			this.ctlGridOnline_DetailKeys.input_AllowAddNew = true;
			this.ctlGridOnline_DetailKeys.input_AllowDelete = true;
			this.ctlGridOnline_DetailKeys.input_AllowUpdate = true;

			// Load runs before SetLayout, so the layout is applied to the columns the load
			// produced.
			this.ctlGridOnline_DetailKeys.Load();
			this.ctlGridOnline_DetailKeys.SetLayout();
		}
		catch (Exception e)
		{
			clsMessaging.ShowError(e, this);
		}
	}

	private void Load_DetailKeyTexts(int _DetailKeyID)
	{
		try
		{
			this.ctlGridOnline_DetailKeyTexts.DataSource = null;

			this.ctlGridOnline_DetailKeyTexts.input_Database = this.input_clsDetailTables.input_Database;
			this.ctlGridOnline_DetailKeyTexts.input_Schema = this.input_clsDetailTables.input_Schema;
			this.ctlGridOnline_DetailKeyTexts.input_Table = this.input_clsDetailTables.input_DetailKeyTexts_Table;
			this.ctlGridOnline_DetailKeyTexts.input_clsData = this.input_clsDetailTables.input_clsData;
			// The column name keeps its brackets because it goes into the SQL filter, while cell
			// keys strip them. For "[FK_DetailKey]" and ID 12 this yields "WHERE [FK_DetailKey] =
			// 12".
			this.ctlGridOnline_DetailKeyTexts.input_WHERE = "WHERE " + this.input_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey + " = " + _DetailKeyID.ToString();
			this.ctlGridOnline_DetailKeyTexts.input_AllowAddNew = true;
			this.ctlGridOnline_DetailKeyTexts.input_AllowDelete = true;
			this.ctlGridOnline_DetailKeyTexts.input_AllowUpdate = true;

			this.ctlGridOnline_DetailKeyTexts.Load();
			this.ctlGridOnline_DetailKeyTexts.SetLayout();
		}
		catch (Exception e)
		{
			clsMessaging.ShowError(e, this);
		}
	}

	private void Load_DetailKeyValues(int _DetailKeyID)
	{
		try
		{
			this.ctlGridOnline_DetailKeyValues.DataSource = null;

			this.ctlGridOnline_DetailKeyValues.input_Database = this.input_clsDetailTables.input_Database;
			this.ctlGridOnline_DetailKeyValues.input_Schema = this.input_clsDetailTables.input_Schema;
			this.ctlGridOnline_DetailKeyValues.input_Table = this.input_clsDetailTables.input_DetailKeyValues_Table;
			this.ctlGridOnline_DetailKeyValues.input_clsData = this.input_clsDetailTables.input_clsData;
			// Filtered by the same key ID and built the same way as the texts grid's filter.
			this.ctlGridOnline_DetailKeyValues.input_WHERE = "WHERE " + this.input_clsDetailTables.input_DetailKeyValues_Column_FK_DetailKey + " = " + _DetailKeyID.ToString();
			this.ctlGridOnline_DetailKeyValues.input_AllowAddNew = true;
			this.ctlGridOnline_DetailKeyValues.input_AllowDelete = true;
			this.ctlGridOnline_DetailKeyValues.input_AllowUpdate = true;

			this.ctlGridOnline_DetailKeyValues.Load();
			this.ctlGridOnline_DetailKeyValues.SetLayout();
		}
		catch (Exception e)
		{
			clsMessaging.ShowError(e, this);
		}
	}

	private void Load_Details(int _DetailKeyID)
	{
		try
		{
			this.ctlGridOnline_Details.DataSource = null;

			this.ctlGridOnline_Details.input_Database = this.input_clsDetailTables.input_Database;
			this.ctlGridOnline_Details.input_Schema = this.input_clsDetailTables.input_Schema;
			this.ctlGridOnline_Details.input_Table = this.input_clsDetailTables.input_Details_Table;
			this.ctlGridOnline_Details.input_clsData = this.input_clsDetailTables.input_clsData;
			// Same filter pattern on the details table's foreign-key column.
			this.ctlGridOnline_Details.input_WHERE = "WHERE " + this.input_clsDetailTables.input_Details_Column_FK_DetailKey + " = " + _DetailKeyID.ToString();
			this.ctlGridOnline_Details.input_AllowAddNew = true;
			this.ctlGridOnline_Details.input_AllowDelete = true;
			this.ctlGridOnline_Details.input_AllowUpdate = true;

			this.ctlGridOnline_Details.Load();
			this.ctlGridOnline_Details.SetLayout();
		}
		catch (Exception e)
		{
			clsMessaging.ShowError(e, this);
		}
	}
		
	/// <summary>
	/// Each item's data value is the ID column as text, and its display text is the DataType
	/// column. Column names are stripped of brackets to index the DataRow.
	/// </summary>
	private Infragistics.Win.ValueList GetDataTypes()
	{
		Infragistics.Win.ValueList ovalueList = new Infragistics.Win.ValueList();

		if (this.input_clsDetailTables.return_DataTable_DataTypes.Rows.Count != 0)
		{
			foreach (DataRow ofoundDataRow in this.input_clsDetailTables.return_DataTable_DataTypes.Rows)
			{
				ovalueList.ValueListItems.Add(ofoundDataRow[this.input_clsDetailTables.input_DataTypes_Column_ID.Replace("[", "").Replace("]", "")].ToString(), ofoundDataRow[this.input_clsDetailTables.input_DataTypes_Column_DataType.Replace("[", "").Replace("]", "")].ToString());
			}
		}

		// Returns null for an empty list, so callers get no value list rather than an empty
		// dropdown.
		if (ovalueList.ValueListItems.Count == 0) { return null; }

		return ovalueList;
	}

	/// <summary>
	/// Builds the Parent dropdown the same way from return_DataTable_Parent, using the ID as the
	/// value and the Text column as the display.
	/// </summary>
	private Infragistics.Win.ValueList GetParent()
	{
		Infragistics.Win.ValueList ovalueList = new Infragistics.Win.ValueList();

		if (this.input_clsDetailTables.return_DataTable_Parent.Rows.Count != 0)
		{
			foreach (DataRow ofoundDataRow in this.input_clsDetailTables.return_DataTable_Parent.Rows)
			{
				ovalueList.ValueListItems.Add(ofoundDataRow[this.input_clsDetailTables.input_Parent_Column_ID.Replace("[", "").Replace("]", "")].ToString(), ofoundDataRow[this.input_clsDetailTables.input_Parent_Column_Text.Replace("[", "").Replace("]", "")].ToString());
			}
		}

		// Null on an empty list, as in GetDataTypes.
		if (ovalueList.ValueListItems.Count == 0) { return null; }

		return ovalueList;
	}

#endregion
}
}
