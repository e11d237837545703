/*
 * Shows a two-level navigation bar whose groups and items are built from two tables of a DataSet,
 * and records which group and item the user pressed. Callers set the input_ fields and then call
 * Load to rebuild the bar from scratch, or Merge to bring the existing groups and items in line
 * with changed data. Group and item keys are the ID column values turned into strings. The mouse
 * handler and SelectFirstItem turn those keys back into ints with Convert.ToInt32 and write them
 * to the return_ fields, which callers read afterwards. SetLayout runs once from the constructor
 * and styles every appearance from layout settings.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinExplorerBar;
using bradavel;
using bradavel.layout.windows;
using bradavel.windows.collections;
using bradavel.windows.controls;
using bradavel.windows.drawfilters;

namespace bradavel.windows.controls
{
	/// <summary>
	/// Public fields act as both configuration (input_) and output (return_). This class raises no
	/// event of its own when the return_ values change, so callers read them after the user's click
	/// has been handled.
	/// </summary>
	public class ctlNavigation : Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
	{
		/// <summary>
		/// Created in InitializeComponent with components as its container, so it is released when
		/// components is disposed.
		/// </summary>
		private System.Windows.Forms.ToolTip toolTip_Navigation;
		/// <summary>
		/// Stays null until InitializeComponent runs, which is why Dispose checks it before use.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		// input
		public DataSet input_DataSet;
		/// <summary>
		/// Load and Merge look up this table in input_DataSet by name and read its Rows without
		/// checking. Whenever the DataSet holds any table, this name must match one of them.
		/// </summary>
		public string input_GroupsTableName;
		/// <summary>
		/// The string form of this column becomes each group's key. It must convert to an int
		/// wherever a group bitmap collection is used or a group is reported back, because those
		/// paths call Convert.ToInt32 on it.
		/// </summary>
		public string input_GroupsAttributeID;
		public string input_GroupsAttributeName;
		/// <summary>
		/// Copied into each group's ToolTipText by Load only; Merge never sets tooltips.
		/// </summary>
		public string input_GroupsAttributeDescription;
		/// <summary>
		/// Load and Merge scan every row of this table once for each group row, so the work grows
		/// with groups times items.
		/// </summary>
		public string input_ItemsTableName;
		public string input_ItemsAttributeID;
		/// <summary>
		/// Matched against the group ID by string comparison. For example, FK 4 and group ID 4 both
		/// give "4", so the item lands in group "4". An item row whose FK matches no group row is
		/// never shown.
		/// </summary>
		public string input_ItemsAttributeFK;
		public string input_ItemsAttributeName;
		public string input_ItemsAttributeDescription;
		/// <summary>
		/// Used for every group only while input_GroupsBitmapCollection is empty. A non-empty
		/// collection takes precedence even for groups it has no entry for, and those groups then
		/// get no image.
		/// </summary>
		public Bitmap input_GroupsBitmap;
		/// <summary>
		/// Same rule for items: this single bitmap applies only while input_ItemsBitmapCollection
		/// is empty.
		/// </summary>
		public Bitmap input_ItemsBitmap;
		/// <summary>
		/// Looked up with the group ID converted to int, through GetItem and the entry's
		/// return_Bitmap.
		/// </summary>
		public BitmapCollection input_GroupsBitmapCollection;
		public BitmapCollection input_ItemsBitmapCollection;

		// return
		public int return_GroupID;
		/// <summary>
		/// Together with return_GroupID, this describes the last selection. 0 and "" mean
		/// "nothing", so a real ID of 0 cannot be told apart from no selection.
		/// </summary>
		public string return_GroupName;
		public int return_ItemID;
		public string return_ItemName;
		/// <summary>
		/// Receives the item's Tag, which Load and Merge fill with the string value of a Tag
		/// column. The reset value is "", not null.
		/// </summary>
		public object return_ItemTag;

		/// <summary>
		/// The defaults match tables named Groups and Items that have ID, Name and Description
		/// columns, with FK_Group linking items to groups. The empty DataSet means Load only clears
		/// the bar until the caller supplies data. SetLayout runs after InitializeComponent so the
		/// styling applies to a fully created control.
		/// </summary>
		public ctlNavigation()
		{
			// initialize variables
			input_DataSet = new DataSet();
			input_GroupsTableName = "Groups";
			input_GroupsAttributeID = "ID";
			input_GroupsAttributeName = "Name";
			input_GroupsAttributeDescription = "Description";
			input_ItemsTableName = "Items";
			input_ItemsAttributeID = "ID";
			input_ItemsAttributeFK = "FK_Group";
			input_ItemsAttributeName = "Name";
			input_ItemsAttributeDescription = "Description";
			input_GroupsBitmap = null;
			input_ItemsBitmap = null;
			input_GroupsBitmapCollection = new BitmapCollection();
			input_ItemsBitmapCollection = new BitmapCollection();
			return_GroupID = 0;
			return_GroupName = "";
			return_ItemID = 0;
			return_ItemName = "";
			// Starts as "", matching the value the mouse handler writes when no item is hit.
			return_ItemTag = "";

			// required for Windows Form Designer support
			InitializeComponent();

			// set layout
			SetLayout();
		}
		/// <summary>
		/// Releases the designer container, and with it the tooltip component, only on an explicit
		/// dispose, then lets the explorer bar release its own resources.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.toolTip_Navigation = new System.Windows.Forms.ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ctlNavigation_MouseDown);
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region OnPaint
		/// <summary>
		/// Adds nothing to the base painting; the custom drawing comes from the DrawFilter set in
		/// SetLayout.
		/// </summary>
		protected override void OnPaint( PaintEventArgs pe )
		{
			base.OnPaint( pe );
		}
		#endregion
		#region _MouseDown
		/// <summary>
		/// Wired to MouseDown in InitializeComponent, so it runs for any mouse button. It refreshes
		/// all five return_ fields on every press.
		/// </summary>
		private void ctlNavigation_MouseDown( object sender, System.Windows.Forms.MouseEventArgs e )
		{
			// The event coordinates are relative to this control, which is what the control's
			// UIElement hit test expects. The result is null when no element lies under the point.
			UIElement ue_Element = this.UIElement.ElementFromPoint( new System.Drawing.Point( e.X, e.Y ) );

			if( ue_Element != null )
			{
				// item
				ItemUIElementBase ue_Item = ( ItemUIElementBase )ue_Element.GetAncestor( typeof( ItemUIElementBase ) );

				// GetAncestor walks up the element tree, so a press on any part inside an item
				// still resolves to that item.
				if( ue_Item != null )
				{
					// The keys are the ID strings set by Load or Merge, so key "12" becomes 12. A
					// non-numeric key throws a FormatException here.
					this.return_GroupID = Convert.ToInt32( ue_Item.Item.Group.Key );
					this.return_GroupName = ue_Item.Item.Group.Text;
					this.return_ItemID = Convert.ToInt32( ue_Item.Item.Key );
					this.return_ItemName = ue_Item.Item.Text;
					// This may be null or the Tag column's string, depending on how the item was
					// filled.
					this.return_ItemTag = ue_Item.Item.Tag;
				}
				else
				{
					// No item was hit, so the item fields are cleared first and the group fields
					// are decided below.
					this.return_ItemID = 0;
					this.return_ItemName = "";
					this.return_ItemTag = "";

					// area
					GroupAreaUIElement ue_Area = ( GroupAreaUIElement )ue_Element.GetAncestor( typeof( GroupAreaUIElement ) );

					if( ue_Area != null )
					{
						// Inside a group's area but not on an item, the active group is reported.
						// For example, pressing empty space under the items of active group "3"
						// gives return_GroupID 3 and return_ItemID 0.
						if( ue_Area.ExplorerBar.ActiveGroup != null )
						{
							this.return_GroupID = Convert.ToInt32( ue_Area.ExplorerBar.ActiveGroup.Key );
							this.return_GroupName = ue_Area.ExplorerBar.ActiveGroup.Text;
						}
						else
						{
							this.return_GroupID = 0;
							this.return_GroupName = "";
						}
					}
					else
					{
						// The hit element lies outside any group area, so no group is reported.
						this.return_GroupID = 0;
						this.return_GroupName = "";
					}
				}
			}
			else
			{
				// Nothing lies under the point at all, so every return_ field goes back to its
				// "nothing" value.
				this.return_ItemID = 0;
				this.return_ItemName = "";
				this.return_ItemTag = "";
				this.return_GroupID = 0;
				this.return_GroupName = "";
			}
		}
		#endregion

		#region Load
		/// <summary>
		/// Rebuilds the bar completely. Any earlier active or checked state is lost, and the
		/// return_ fields are left untouched. Call this again after changing input_ fields or data;
		/// the bar does not watch the DataSet.
		/// </summary>
		public void Load()
		{
			// Every group's items are cleared before the groups themselves are cleared.
			foreach( UltraExplorerBarGroup u_Group in this.Groups )
			{
				// clear items
				u_Group.Items.Clear();
			}

			// groups
			this.Groups.Clear();

			// With no tables the bar ends up empty. With any table present, both named tables must
			// exist.
			if( input_DataSet.Tables.Count != 0 )
			{
				foreach( DataRow dr_Group in input_DataSet.Tables[ this.input_GroupsTableName ].Rows )
				{
					// The key is the ID's string form and the text is the Name. For example, ID 5
					// with Name "Sales" gives a group keyed "5" that shows "Sales". Every later
					// lookup in this loop goes back through this key.
					this.Groups.Add( dr_Group[ this.input_GroupsAttributeID ].ToString(), dr_Group[ this.input_GroupsAttributeName ].ToString() );

					// The precedence is that a non-empty collection wins over the single bitmap,
					// even for a group it lacks.
					if( this.input_GroupsBitmapCollection.Count != 0 )
					{
						// GetItem is called with the int ID, so a non-numeric ID throws here. A
						// null result leaves the group without an image.
						if( this.input_GroupsBitmapCollection.GetItem( Convert.ToInt32( dr_Group[ this.input_GroupsAttributeID ].ToString() ) ) != null )
						{
							// The same bitmap is set on both the large and the small appearance,
							// so the image shows in either display style.
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_GroupsBitmapCollection.GetItem( Convert.ToInt32( dr_Group[ this.input_GroupsAttributeID ].ToString() ) ).return_Bitmap;
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_GroupsBitmapCollection.GetItem( Convert.ToInt32( dr_Group[ this.input_GroupsAttributeID ].ToString() ) ).return_Bitmap;
						}
					}
					else
					{
						// This single bitmap is the fallback, used only because the collection is
						// empty.
						if( this.input_GroupsBitmap != null )
						{
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_GroupsBitmap;
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_GroupsBitmap;
						}
					}

					// The Description value becomes the tooltip. A DBNull value gives an empty
					// string through ToString.
					this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].ToolTipText = dr_Group[ this.input_GroupsAttributeDescription ].ToString();

					// The whole items table is scanned for each group, and the FK test below picks
					// that group's items.
					foreach( DataRow dr_Item in input_DataSet.Tables[ this.input_ItemsTableName ].Rows )
					{
						// Both sides are compared as strings, so the columns may differ in type as
						// long as their text forms agree.
						if( dr_Item[ this.input_ItemsAttributeFK ].ToString() == dr_Group[ this.input_GroupsAttributeID ].ToString() )
						{
							// The item key is the item ID's string form, and the shown text is the
							// item Name.
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items.Add( dr_Item[ this.input_ItemsAttributeID ].ToString(), dr_Item[ this.input_ItemsAttributeName ].ToString() );

							// Items follow the same precedence as groups: the collection if it is
							// non-empty, otherwise the single bitmap.
							if( this.input_ItemsBitmapCollection.Count != 0 )
							{
								// The lookup uses the item ID as an int. A null result means this
								// item gets no image.
								if( this.input_ItemsBitmapCollection.GetItem( Convert.ToInt32( dr_Item[ this.input_ItemsAttributeID ].ToString() ) ) != null )
								{
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_ItemsBitmapCollection.GetItem( Convert.ToInt32( dr_Item[ this.input_ItemsAttributeID ].ToString() ) ).return_Bitmap;
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_ItemsBitmapCollection.GetItem( Convert.ToInt32( dr_Item[ this.input_ItemsAttributeID ].ToString() ) ).return_Bitmap;
								}
							}
							else
							{
								if( this.input_ItemsBitmap != null )
								{
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_ItemsBitmap;
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_ItemsBitmap;
								}
							}

							// Item descriptions become tooltips here only; Merge leaves tooltips
							// alone.
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].ToolTipText = dr_Item[ this.input_ItemsAttributeDescription ].ToString();

							// Tag
							if( dr_Item.Table.Columns.Contains( "Tag" ) )
							{
								// The column name is fixed as "Tag" and is not taken from the
								// input_ fields. The value is stored as a string, so a numeric Tag
								// comes back in return_ItemTag as text.
								this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Tag = dr_Item[ "Tag" ].ToString();
							}
						}
					}
				}
			}
		}
		#endregion
		#region _Merge
		/// <summary>
		/// Brings the bar in line with the data without a full rebuild, so surviving groups and
		/// items keep their state. The first pass prunes items that no longer match a row. The
		/// second pass adds groups that are new. The third pass adds new items and reapplies images
		/// and tags. Existing groups keep their shown text, and no tooltips are set. With no tables
		/// it does nothing.
		/// </summary>
		public void Merge()
		{
			// If the DataSet has no tables, the current groups and items are all kept as they are.
			if( input_DataSet.Tables.Count != 0 )
			{
				foreach( UltraExplorerBarGroup u_Group in this.Groups )
				{
					// A fresh view over the groups table is filtered for each existing group.
					DataView dw_Group = new DataView( input_DataSet.Tables[ this.input_GroupsTableName ] );

					// The key goes in unquoted, so it is compared as a value against the ID
					// column. For example, key "3" and text "A'B" give the filter "ID = 3 AND Name
					// = 'A''B' ". Column names are inserted bare, so they must read as valid names
					// in a filter expression.
					dw_Group.RowFilter = this.input_GroupsAttributeID + " = " + u_Group.Key + " ";
					// Single quotes in the text are doubled so the literal stays well formed, and
					// a null text is treated as empty.
					dw_Group.RowFilter = dw_Group.RowFilter + "AND " + this.input_GroupsAttributeName + " = '" + ( u_Group.Text ?? "" ).Replace( "'", "''" ) + "' ";

					// No row has both this ID and this name, so the group's items are cleared but
					// the group itself stays. Because its key still exists, the later passes do
					// not re-add it. They do put back the items that match its ID, and the group
					// keeps its old text.
					if( dw_Group.Count == 0 )
					{
						// clear items
						u_Group.Items.Clear();
					}
					else
					{
						// The loop runs backwards so removing an item does not shift the items not
						// yet visited.
						for( int i = u_Group.Items.Count - 1; i >= 0; i-- )
						{
							UltraExplorerBarItem u_Item = u_Group.Items[ i ];
							DataView dw_Item = new DataView( input_DataSet.Tables[ this.input_ItemsTableName ] );

							// The filter requires ID, Name and FK together. An item that was
							// renamed or moved to another group is removed here, and the third
							// pass adds it again with its current name under its current group.
							dw_Item.RowFilter = this.input_ItemsAttributeID + " = " + u_Item.Key + " ";
							dw_Item.RowFilter = dw_Item.RowFilter + "AND " + this.input_ItemsAttributeName + " = '" + ( u_Item.Text ?? "" ).Replace( "'", "''" ) + "' ";
							// The group key is used as the FK value, unquoted, like the ID above.
							dw_Item.RowFilter = dw_Item.RowFilter + "AND " + this.input_ItemsAttributeFK + " = " + u_Group.Key + " ";

							// No row matches this item any more, so it is taken out of the group.
							if( dw_Item.Count == 0 )
							{
								// remove item
								u_Group.Items.Remove( u_Item );
							}
						}
					}
				}

				// groups
				foreach( DataRow dr_Group in input_DataSet.Tables[ this.input_GroupsTableName ].Rows )
				{
					// Groups new in the data are added by key; existing ones, matched by key
					// alone, are not touched.
					if( ! this.Groups.Exists( dr_Group[ this.input_GroupsAttributeID ].ToString() ) )
					{
						this.Groups.Add( dr_Group[ this.input_GroupsAttributeID ].ToString(), dr_Group[ this.input_GroupsAttributeName ].ToString() );
					}
				}

				// groups, items
				foreach( DataRow dr_Group in input_DataSet.Tables[ this.input_GroupsTableName ].Rows )
				{
					// This repeats the existence check so every group row is sure to be present
					// before Groups is indexed by its key below.
					if( ! this.Groups.Exists( dr_Group[ this.input_GroupsAttributeID ].ToString() ) )
					{
						this.Groups.Add( dr_Group[ this.input_GroupsAttributeID ].ToString(), dr_Group[ this.input_GroupsAttributeName ].ToString() );
					}

					// Images are reapplied to every group, old and new, with the same
					// collection-over-single-bitmap rule as Load.
					if( this.input_GroupsBitmapCollection.Count != 0 )
					{
						if( this.input_GroupsBitmapCollection.GetItem( Convert.ToInt32( dr_Group[ this.input_GroupsAttributeID ].ToString() ) ) != null )
						{
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_GroupsBitmapCollection.GetItem( Convert.ToInt32( dr_Group[ this.input_GroupsAttributeID ].ToString() ) ).return_Bitmap;
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_GroupsBitmapCollection.GetItem( Convert.ToInt32( dr_Group[ this.input_GroupsAttributeID ].ToString() ) ).return_Bitmap;
						}
					}
					else
					{
						if( this.input_GroupsBitmap != null )
						{
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_GroupsBitmap;
							this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_GroupsBitmap;
						}
					}

					// This pass adds missing items and refreshes their images and tags, matching
					// items to groups by the same string FK test as Load.
					foreach( DataRow dr_Item in input_DataSet.Tables[ this.input_ItemsTableName ].Rows )
					{
						if( dr_Item[ this.input_ItemsAttributeFK ].ToString() == dr_Group[ this.input_GroupsAttributeID ].ToString() )
						{
							// Existing items are found by key and kept, so their active and
							// checked state survives. Only missing ones are added, with their Name
							// as text.
							if( ! this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items.Exists( dr_Item[ this.input_ItemsAttributeID ].ToString() ) )
							{
								this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items.Add( dr_Item[ this.input_ItemsAttributeID ].ToString(), dr_Item[ this.input_ItemsAttributeName ].ToString() );
							}

							// Item images are reapplied to every matching item, including ones
							// that already existed.
							if( this.input_ItemsBitmapCollection.Count != 0 )
							{
								if( this.input_ItemsBitmapCollection.GetItem( Convert.ToInt32( dr_Item[ this.input_ItemsAttributeID ].ToString() ) ) != null )
								{
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_ItemsBitmapCollection.GetItem( Convert.ToInt32( dr_Item[ this.input_ItemsAttributeID ].ToString() ) ).return_Bitmap;
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_ItemsBitmapCollection.GetItem( Convert.ToInt32( dr_Item[ this.input_ItemsAttributeID ].ToString() ) ).return_Bitmap;
								}
							}
							else
							{
								if( this.input_ItemsBitmap != null )
								{
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesLarge.Appearance.Image = this.input_ItemsBitmap;
									this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Settings.AppearancesSmall.Appearance.Image = this.input_ItemsBitmap;
								}
							}

							// Tag
							if( dr_Item.Table.Columns.Contains( "Tag" ) )
							{
								// The Tag is rewritten on every Merge, so a changed Tag value
								// reaches existing items.
								this.Groups[ dr_Group[ this.input_GroupsAttributeID ].ToString() ].Items[ dr_Item[ this.input_ItemsAttributeID ].ToString() ].Tag = dr_Item[ "Tag" ].ToString();
							}
						}
					}
				}
			}
		}
		#endregion

		#region SetLayout
		/// <summary>
		/// Restyles the whole bar from layout settings. It builds thirteen new Appearance objects
		/// and replaces the current ones, so any appearance changes made earlier are overwritten.
		/// It can be called again to restyle.
		/// </summary>
		public void SetLayout()
		{
			//layout
			this.DrawFilter = new NoFocusRect();

			// OS themes are turned off, so the bar draws with the appearances assigned below, and
			// items highlight their text on hover.
			this.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.ItemSettings.HotTrackStyle = ItemHotTrackStyle.HighlightText;
			this.GroupSettings.HotTracking = Infragistics.Win.DefaultableBoolean.True;

			// custom layout
			clsLayout layout = new clsLayout();

			// Each appearance follows one pattern. Every colour is looked up under a key of the
			// form "ctlNavigation." plus the property path, with the control's current value
			// passed in alongside. The result is cast to Color, so a lookup that yields any other
			// type throws. SetFont then fills the font through the ref parameter, and the new
			// object replaces the old one.
			Infragistics.Win.Appearance a_Container = new Infragistics.Win.Appearance();
			// The current colour is read from this.Appearance before that property is replaced
			// below.
			a_Container.BackColor = ( Color )layout.GetLayout( "ctlNavigation.Appearance.BackColor", this.Appearance.BackColor, _Variables.static_LayoutNamespace );
			a_Container.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.Appearance.BackColor2", this.Appearance.BackColor2, _Variables.static_LayoutNamespace );
			a_Container.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.Appearance.ForeColor", this.Appearance.ForeColor, _Variables.static_LayoutNamespace );
			a_Container.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.Appearance.BorderColor", this.Appearance.BorderColor, _Variables.static_LayoutNamespace );
			a_Container.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.Appearance.BorderColor2", this.Appearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_Container, "ctlNavigation.Appearance", _Variables.static_LayoutNamespace );
			// The control-wide appearance is assigned only after all its colours and its font are
			// filled.
			this.Appearance = a_Container;

			// These are the group body appearances, small and large, built by the same pattern.
			Infragistics.Win.Appearance a_GS = new Infragistics.Win.Appearance();
			a_GS.BackColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.Appearance.BackColor", this.GroupSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace );
			a_GS.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.Appearance.BackColor2", this.GroupSettings.AppearancesSmall.Appearance.BackColor2, _Variables.static_LayoutNamespace );
			a_GS.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.Appearance.ForeColor", this.GroupSettings.AppearancesSmall.Appearance.ForeColor, _Variables.static_LayoutNamespace );
			a_GS.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.Appearance.BorderColor", this.GroupSettings.AppearancesSmall.Appearance.BorderColor, _Variables.static_LayoutNamespace );
			a_GS.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.Appearance.BorderColor2", this.GroupSettings.AppearancesSmall.Appearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_GS, "ctlNavigation.GroupSettings.AppearancesSmall.Appearance", _Variables.static_LayoutNamespace );
			this.GroupSettings.AppearancesSmall.Appearance = a_GS;
			Infragistics.Win.Appearance a_GL = new Infragistics.Win.Appearance();
			a_GL.BackColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.Appearance.BackColor", this.GroupSettings.AppearancesLarge.Appearance.BackColor, _Variables.static_LayoutNamespace );
			a_GL.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.Appearance.BackColor2", this.GroupSettings.AppearancesLarge.Appearance.BackColor2, _Variables.static_LayoutNamespace );
			a_GL.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.Appearance.ForeColor", this.GroupSettings.AppearancesLarge.Appearance.ForeColor, _Variables.static_LayoutNamespace );
			a_GL.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.Appearance.BorderColor", this.GroupSettings.AppearancesLarge.Appearance.BorderColor, _Variables.static_LayoutNamespace );
			a_GL.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.Appearance.BorderColor2", this.GroupSettings.AppearancesLarge.Appearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_GL, "ctlNavigation.GroupSettings.AppearancesLarge.Appearance", _Variables.static_LayoutNamespace );
			this.GroupSettings.AppearancesLarge.Appearance = a_GL;
			// These are the group header appearances, small and large.
			Infragistics.Win.Appearance a_GSHA = new Infragistics.Win.Appearance();
			a_GSHA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor", this.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_GSHA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor2", this.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_GSHA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.HeaderAppearance.ForeColor", this.GroupSettings.AppearancesSmall.HeaderAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_GSHA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor", this.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_GSHA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor2", this.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_GSHA, "ctlNavigation.GroupSettings.AppearancesSmall.HeaderAppearance", _Variables.static_LayoutNamespace );
			this.GroupSettings.AppearancesSmall.HeaderAppearance = a_GSHA;
			Infragistics.Win.Appearance a_GLHA = new Infragistics.Win.Appearance();
			a_GLHA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor", this.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_GLHA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor2", this.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_GLHA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.HeaderAppearance.ForeColor", this.GroupSettings.AppearancesLarge.HeaderAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_GLHA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor", this.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_GLHA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor2", this.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_GLHA, "ctlNavigation.GroupSettings.AppearancesLarge.HeaderAppearance", _Variables.static_LayoutNamespace );
			this.GroupSettings.AppearancesLarge.HeaderAppearance = a_GLHA;

			// This is the item hover appearance in both sizes, shown while hot tracking.
			Infragistics.Win.Appearance a_ISHTA = new Infragistics.Win.Appearance();
			a_ISHTA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor", this.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_ISHTA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor2", this.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ISHTA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.HotTrackAppearance.ForeColor", this.ItemSettings.AppearancesSmall.HotTrackAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ISHTA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor", this.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ISHTA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor2", this.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ISHTA, "ctlNavigation.ItemSettings.AppearancesSmall.HotTrackAppearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesSmall.HotTrackAppearance = a_ISHTA;
			Infragistics.Win.Appearance a_ILHTA = new Infragistics.Win.Appearance();
			a_ILHTA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor", this.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_ILHTA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor2", this.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ILHTA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.HotTrackAppearance.ForeColor", this.ItemSettings.AppearancesLarge.HotTrackAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ILHTA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor", this.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ILHTA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor2", this.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ILHTA, "ctlNavigation.ItemSettings.AppearancesLarge.HotTrackAppearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesLarge.HotTrackAppearance = a_ILHTA;

			// This is the checked item appearance. SelectFirstItem checks an item, so this is how
			// the first item looks after it runs.
			Infragistics.Win.Appearance a_ISCA = new Infragistics.Win.Appearance();
			a_ISCA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor", this.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_ISCA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor2", this.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ISCA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.CheckedAppearance.ForeColor", this.ItemSettings.AppearancesSmall.CheckedAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ISCA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor", this.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ISCA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor2", this.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ISCA, "ctlNavigation.ItemSettings.AppearancesSmall.CheckedAppearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesSmall.CheckedAppearance = a_ISCA;
			Infragistics.Win.Appearance a_ILCA = new Infragistics.Win.Appearance();
			a_ILCA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor", this.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_ILCA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor2", this.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ILCA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.CheckedAppearance.ForeColor", this.ItemSettings.AppearancesLarge.CheckedAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ILCA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor", this.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ILCA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor2", this.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ILCA, "ctlNavigation.ItemSettings.AppearancesLarge.CheckedAppearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesLarge.CheckedAppearance = a_ILCA;

			// This is the active item appearance in both sizes.
			Infragistics.Win.Appearance a_ISAA = new Infragistics.Win.Appearance();
			a_ISAA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor", this.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_ISAA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor2", this.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ISAA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.ActiveAppearance.ForeColor", this.ItemSettings.AppearancesSmall.ActiveAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ISAA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor", this.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ISAA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor2", this.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ISAA, "ctlNavigation.ItemSettings.AppearancesSmall.ActiveAppearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesSmall.ActiveAppearance = a_ISAA;
			Infragistics.Win.Appearance a_ILAA = new Infragistics.Win.Appearance();
			a_ILAA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor", this.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor, _Variables.static_LayoutNamespace );
			a_ILAA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor2", this.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ILAA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.ActiveAppearance.ForeColor", this.ItemSettings.AppearancesLarge.ActiveAppearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ILAA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor", this.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ILAA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor2", this.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ILAA, "ctlNavigation.ItemSettings.AppearancesLarge.ActiveAppearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesLarge.ActiveAppearance = a_ILAA;

			// These are the base item appearances for the whole bar. Load and Merge put images on
			// each item's own Settings, not on these.
			Infragistics.Win.Appearance a_ISA = new Infragistics.Win.Appearance();
			a_ISA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.Appearance.BackColor", this.ItemSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace );
			a_ISA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.Appearance.BackColor2", this.ItemSettings.AppearancesSmall.Appearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ISA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.Appearance.ForeColor", this.ItemSettings.AppearancesSmall.Appearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ISA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.Appearance.BorderColor", this.ItemSettings.AppearancesSmall.Appearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ISA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesSmall.Appearance.BorderColor2", this.ItemSettings.AppearancesSmall.Appearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ISA, "ctlNavigation.ItemSettings.AppearancesSmall.Appearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesSmall.Appearance = a_ISA;
			Infragistics.Win.Appearance a_ILA = new Infragistics.Win.Appearance();
			a_ILA.BackColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.Appearance.BackColor", this.ItemSettings.AppearancesLarge.Appearance.BackColor, _Variables.static_LayoutNamespace );
			a_ILA.BackColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.Appearance.BackColor2", this.ItemSettings.AppearancesLarge.Appearance.BackColor2, _Variables.static_LayoutNamespace );
			a_ILA.ForeColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.Appearance.ForeColor", this.ItemSettings.AppearancesLarge.Appearance.ForeColor, _Variables.static_LayoutNamespace );
			a_ILA.BorderColor = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.Appearance.BorderColor", this.ItemSettings.AppearancesLarge.Appearance.BorderColor, _Variables.static_LayoutNamespace );
			a_ILA.BorderColor2 = ( Color )layout.GetLayout( "ctlNavigation.ItemSettings.AppearancesLarge.Appearance.BorderColor2", this.ItemSettings.AppearancesLarge.Appearance.BorderColor2, _Variables.static_LayoutNamespace );
			layout.SetFont( ref a_ILA, "ctlNavigation.ItemSettings.AppearancesLarge.Appearance", _Variables.static_LayoutNamespace );
			this.ItemSettings.AppearancesLarge.Appearance = a_ILA;
		}
		#endregion

		#region _SelectFirstItem
		/// <summary>
		/// Reports and marks the first item of the first group, by index. The foreach with break
		/// takes only that one item. With no groups, or an empty first group, nothing changes and
		/// the return_ fields keep their previous values.
		/// </summary>
		public void SelectFirstItem()
		{
			// select first item
			if( this.Groups.Count != 0 )
			{
				foreach( UltraExplorerBarItem u_Item in this.Groups[ 0 ].Items )
				{
					// The group key goes back to an int, so a non-numeric key throws a
					// FormatException, as in the mouse handler.
					this.return_GroupID = Convert.ToInt32( this.Groups[ 0 ].Key );
					this.return_GroupName = this.Groups[ 0 ].Text;
					this.return_ItemID = Convert.ToInt32( u_Item.Key );
					this.return_ItemName = u_Item.Text;
					// This is null or the Tag column's string, set by Load or Merge.
					this.return_ItemTag = u_Item.Tag;

					// open first item
					u_Item.Active = true;
					// The item is made both active and checked, so it shows with the active and
					// checked appearances set in SetLayout.
					u_Item.Checked = true;

					// Stops after the first item; the loop serves only to reach it when one
					// exists.
					break;
				}
			}
		}
		#endregion
	}
}
