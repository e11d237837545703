/*
 * Shows the reporting start window. On the left is a navigation list of report groups and reports,
 * and on the right is the settings grid of the selected report; buttons and a context menu create,
 * rename, delete, group, preview, export and build reports. Load applies texts and layout and
 * fills the navigation. Shown restores the splitter position, subscribes to the shared language
 * and data change events, selects the first entry, fills the grid, and ends the wait state that
 * Load started. Clicking an entry sets private_SelectedReport, which preview, export and build
 * read, while the context menu is rebuilt on each mouse press from the navigation's current item
 * and group IDs. Each change goes through the shared reporting object and is followed by
 * LoadNavigation, and every event handler passes its exceptions to clsMessaging.ShowError.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Drawing;
using System.Windows.Forms;

using bradavel.reporting.data;
using bradavel.windows.messaging;
using bradavel.languages.foundation;
using bradavel.resources;
using bradavel.layout.windows;
using bradavel.windows.forms;
using bradavel.foundation.settings;
using bradavel.data;
using bradavel.reporting.foundation;

namespace bradavel.reporting.forms
{
    /// <summary>
    ///		Mainform (frmStart)
    /// </summary>
    public partial class frmStart : bradavel.windows.forms.foundation.frmStandard
    {
        #region Variables

        /// <summary>
        /// Per-form settings store. Keys are built from the form's full type name plus a suffix,
        /// and the first argument of GetSetting and SetSetting ("int" or "string") selects the kind
        /// of setting. Three keys are used: two for the splitter position and one for the last
        /// export folder. Every read converts the result with ToString and compares it with "" to
        /// decide whether a value exists.
        /// </summary>
        clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
        /// <summary>
        /// Looks up display texts by key and namespace. Each call also passes an English text as
        /// its third argument, alongside the key.
        /// </summary>
        clsLanguages private_clsLanguages = new clsLanguages();
        /// <summary>
        /// Gives layout colors by key. Each call passes the control's current color as the value to
        /// use with the key, and the result is cast to Color.
        /// </summary>
        clsLayout private_clsLayout = new clsLayout();
        /// <summary>
        /// Report picked in the navigation, or null when a group or nothing is picked.
        /// ctlNavigation_Reports_ItemClick sets it, and preview, export and build read it. Rename,
        /// delete and group changes read the navigation's return fields directly instead.
        /// </summary>
        clsReport private_SelectedReport;

        /// <summary>
        /// Stays false until the end of frmStart_Shown. Until then
        /// splitContainer_Start_SplitterMoved returns early, so the distances set while the form
        /// starts are not written back to the settings.
        /// </summary>
        bool private_IsInitialized = false;
        /// <summary>
        /// Controls created in InitializeComponent. The split container holds the navigation in
        /// Panel1 and the settings grid in Panel2, and the context menu is attached to the
        /// navigation.
        /// </summary>
        SplitContainer splitContainer_Start;
        bradavel.windows.controls.ctlNavigation ctlNavigation_Reports;
        bradavel.windows.controls.grids.ctlGridDetailsOnline ctlGrid_Settings;
        bradavel.windows.controls.buttons.ctlButton ctlButton_CreateGroup;
        bradavel.windows.controls.buttons.ctlButton ctlButton_CreateReport;
        ContextMenuStrip contextMenuStrip_Start;
        ToolStripMenuItem ToolStripMenuItem_Preview;
        ToolStripSeparator ToolStripMenuItem_Line01;
        ToolStripMenuItem ToolStripMenuItem_ReportEdit;
        ToolStripMenuItem ToolStripMenuItem_ReportDelete;
        ToolStripSeparator ToolStripMenuItem_Line02;
        ToolStripMenuItem ToolStripMenuItem_AddReportToGroup;
        ToolStripMenuItem ToolStripMenuItem_RemoveReportFromGroup;
        ToolStripMenuItem ToolStripMenuItem_GroupEdit;
        ToolStripMenuItem ToolStripMenuItem_GroupDelete;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_ReportBuilder;
        ToolStripMenuItem ToolStripMenuItem_ReportBuild;
        ToolStripMenuItem ToolStripMenuItem_Export;

        #endregion //Variables

        #region Constructor

        /// <summary>
        /// Builds the controls and wires the Left and Right buttons, which are not set up in
        /// InitializeComponent.
        /// </summary>
        public frmStart()
        {
            InitializeComponent();

            // The Left button's handler is empty and SetLayout hides the button; the Right button
            // closes the form.
            this.ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            this.ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }

        #endregion //Constructor

        /// <summary>
        /// First stage of start-up: texts, wait state, layout and the initial fill of the
        /// navigation. The wait state stays on through frmStart_Shown, which ends it.
        /// </summary>
        private void frmStart_Load(object sender, EventArgs e)
        {
            try
            {
                // Texts are applied only when input_WithSetTexts is true.
                // clsLanguages_LanguageChanged uses the same flag, so a form created without it
                // keeps its designer texts.
                if (this.input_WithSetTexts == true)
                {
                    SetTexts();
                }

                // The cursor and WaitStart are not reset here. frmStart_Shown resets them after
                // the first grid fill, so the wait covers both loading the navigation and filling
                // the grid.
                Cursor.Current = Cursors.WaitCursor;
                base.WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                // Layout runs after SetTexts, so the sizes and colors it applies are set after the
                // texts are in place.
                SetLayout();

                // Rebuilds the navigation from freshly loaded data rather than merging into
                // entries already shown.
                this.LoadNavigation(false);


            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

        }

        /// <summary>
        /// Second stage of start-up. It restores the splitter, subscribes to the shared events,
        /// fills the grid for the first entry and ends the wait state. Errors go to ShowError, and
        /// any step after the failing one is skipped, including WaitStop and setting
        /// private_IsInitialized.
        /// </summary>
        private void frmStart_Shown(object sender, EventArgs e)
        {
            try
            {
               

                // First of two stored splitter positions. This one is under the "int" key named
                // after the split container and is written in frmStart_FormClosing.
                if (private_clsSettings.GetSetting("int", base.GetType().FullName + "." + this.splitContainer_Start.Name + ".SplitterDistance").ToString() != "")
                {
                    // Convert.ToInt32 throws on non-numeric stored text. SplitContainer can also
                    // reject a distance that does not fit its current size. Either error leaves
                    // the current distance in place, and the rest of this method still runs.
                    try
                    {
                        this.splitContainer_Start.SplitterDistance = Convert.ToInt32(private_clsSettings.GetSetting("int", base.GetType().FullName + "." + this.splitContainer_Start.Name + ".SplitterDistance"));
                    }
                    catch (Exception)
                    {
                    }
                }
                
                //Only execute if Runtime
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    

                    // The events are static, so each subscription keeps a reference to this form
                    // until frmStart_FormClosing removes it. Both subscribe and unsubscribe depend
                    // on the same runtime flag.
                    clsLanguages.LanguageChanged +=new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    clsData.DataChanged += new clsData.clsData_DataChanged_EventHandler(clsData_DataChanged);
                }                            

                // ItemClick is called by hand with null arguments after picking the first entry.
                // The handler reads only the navigation's return fields, so this fills the grid
                // just as a real click would.
                this.ctlNavigation_Reports.SelectFirstItem();
                this.ctlNavigation_Reports_ItemClick(null, null);
                                
                // Second stored position, under the "string" key that
                // splitContainer_Start_SplitterMoved writes. Because it is applied after the "int"
                // key, it wins when both hold a number. A value that fails to convert or does not
                // fit the container leaves the earlier distance in place.
                if (private_clsSettings.GetSetting("string", base.GetType().FullName + "." + base.Name + ".splitContainer_Start.SplitterDistance").ToString() != "")
                {
                    try
                    {
                        splitContainer_Start.SplitterDistance = Convert.ToInt32(private_clsSettings.GetSetting("string", base.GetType().FullName + "." + base.Name + ".splitContainer_Start.SplitterDistance").ToString());
                    }
                    catch (Exception)
                    {
                    }
                }
			    
                // Ends the wait state and cursor started in frmStart_Load.
                base.WaitStop();
                Cursor.Current = Cursors.Default;


                // Set last, so that the distances assigned above do not trigger a save in
                // splitContainer_Start_SplitterMoved.
                private_IsInitialized = true;


                
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }


        }

        /// <summary>
        /// Saves the splitter distance under the "int" key and removes the static event
        /// subscriptions. The -= works with new delegate instances because delegates compare equal
        /// when they have the same target object and method.
        /// </summary>
        private void frmStart_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                private_clsSettings.SetSetting("int", base.GetType().FullName + "." + this.splitContainer_Start.Name + ".SplitterDistance", this.splitContainer_Start.SplitterDistance.ToString());

                //Only execute if Runtime
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    clsData.DataChanged -= new clsData.clsData_DataChanged_EventHandler(clsData_DataChanged);
                }
                               
                 
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Empty handler for the Left button, which SetLayout hides.
        /// </summary>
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

        /// <summary>
        /// Calls Close on a new clsStart before closing this form, so the start object's closing
        /// step runs before the window goes away.
        /// </summary>
        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                clsStart start = new clsStart();

                start.Close();

                base.Close();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }


        /// <summary>
        /// Runs when the shared language changes. It rewrites the form's texts when
        /// input_WithSetTexts is set, then calls ctlNavigation_Reports_ItemClick to reload the
        /// settings grid of the report still picked in the navigation. Context menu texts are not
        /// rewritten here; they are rebuilt on the next mouse press.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (this.input_WithSetTexts == true)
                {
                    SetTexts();
                }

                ctlNavigation_Reports_ItemClick(null, null);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Runs when shared data changes. It rebuilds the navigation, moves the selection back to
        /// the first entry and refills the grid for it, so the user's previous pick is not kept.
        /// </summary>
        private void clsData_DataChanged()
        {
            try
            {
                this.LoadNavigation(false);
                this.ctlNavigation_Reports.SelectFirstItem();
                this.ctlNavigation_Reports_ItemClick(null, null);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }



        #region Splitter events

        /// <summary>
        /// Saves the splitter distance under the "string" key after every move once the form is
        /// initialized. Moves made before private_IsInitialized is set are ignored, so the start-up
        /// assignments in frmStart_Shown are not saved.
        /// </summary>
        private void splitContainer_Start_SplitterMoved(object sender, SplitterEventArgs e)
        {
            try
            {
                if (private_IsInitialized == false)
                {
                    return;
                }

                private_clsSettings.SetSetting("string", base.GetType().FullName + "." + base.Name + ".splitContainer_Start.SplitterDistance", this.splitContainer_Start.SplitterDistance.ToString());
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion // Splitter events

        /// <summary>
        /// Prepares the navigation's context menu on each mouse press, using the return fields for
        /// the entry under the press. A report inside a group shows every item, and a group alone
        /// shows only the group edit and delete items. Empty space shows nothing. A nonzero item ID
        /// with group ID 0 matches none of the three branches, so the menu keeps the texts and
        /// visibility from the previous press.
        /// </summary>
        private void ctlNavigation_Reports_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                
                // Report inside a group. The report name is appended in parentheses to the report
                // items, and the group name to the group items. For example, with the English
                // texts and a report named Sales, the preview item reads "Preview Report (Sales)".
                if (ctlNavigation_Reports.return_ItemID != 0 && ctlNavigation_Reports.return_GroupID != 0)
                {
                    ToolStripMenuItem_Preview.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_Preview.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Preview Report") + " (" + ctlNavigation_Reports.return_ItemName + ")";
                    ToolStripMenuItem_Export.Text =  private_clsLanguages.GetText("global.Export", bradavel.foundation._Variables.static_LanguageNamespace, "Export") + " (" + ctlNavigation_Reports.return_ItemName + ")";
                    ToolStripMenuItem_ReportEdit.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Report") + " (" + ctlNavigation_Reports.return_ItemName + ")";
                    ToolStripMenuItem_ReportDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Report") + " (" + ctlNavigation_Reports.return_ItemName + ")";
                    ToolStripMenuItem_ReportBuild.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportBuild.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Build Report") + " (" + ctlNavigation_Reports.return_ItemName + ")";
                    ToolStripMenuItem_AddReportToGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_AddReportToGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Add report to group");
                    ToolStripMenuItem_RemoveReportFromGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_RemoveReportFromGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Remove report from group");
                    ToolStripMenuItem_GroupEdit.Text  = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Group") + " (" + ctlNavigation_Reports.return_GroupName + ")";
                    ToolStripMenuItem_GroupDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Group") + " (" + ctlNavigation_Reports.return_GroupName + ")";

                    ToolStripMenuItem_Preview.Visible = true;
                    ToolStripMenuItem_Export.Visible = true;
                    ToolStripMenuItem_Line01.Visible = true;
                    ToolStripMenuItem_ReportEdit.Visible = true;
                    ToolStripMenuItem_ReportDelete.Visible = true;
                    ToolStripMenuItem_ReportBuild.Visible = true;
                    ToolStripMenuItem_Line02.Visible = true;
                    ToolStripMenuItem_AddReportToGroup.Visible = true;
                    ToolStripMenuItem_RemoveReportFromGroup.Visible = true;
                    ToolStripMenuItem_GroupEdit.Visible = true;
                    ToolStripMenuItem_GroupDelete.Visible = true;

                    // The submenu is cleared and rebuilt on each press from the reports outside
                    // the current group. Each entry's Name holds the report ID from s[0] and its
                    // Text holds the name from s[1]. ToolStripMenuItem_AddReportToGroup_Click
                    // converts Name back with Convert.ToInt32, so s[0] must be numeric text.
                    ToolStripMenuItem_AddReportToGroup.DropDownItems.Clear();
                    foreach (string[] s in bradavel.reporting.data._Variables.current_clsReporting.GetReportsNotInGroup(ctlNavigation_Reports.return_GroupID))
                    {
                        ToolStripMenuItem m = new ToolStripMenuItem();
                        m.Name = s[0];
                        m.Text = s[1];
                        // A new clsResources is created for each entry to fetch the "ok" image. It
                        // uses the platform, color and size from the shared tool strip settings.
                        m.Image = new clsResources().GetImage("ok", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        m.Click += ToolStripMenuItem_AddReportToGroup_Click;
                        ToolStripMenuItem_AddReportToGroup.DropDownItems.Add(m);
                    }

                    ToolStripMenuItem_RemoveReportFromGroup.DropDownItems.Clear();
                    // Reports already in the group fill the remove submenu. It works the same way
                    // as the add submenu but uses the "delete" image and the remove handler.
                    foreach (string[] s in bradavel.reporting.data._Variables.current_clsReporting.GetReportsInGroup(ctlNavigation_Reports.return_GroupID))
                    {
                        ToolStripMenuItem m = new ToolStripMenuItem();
                        m.Name = s[0];
                        m.Text = s[1];
                        m.Image = new clsResources().GetImage("delete", bradavel.windows._Variables.static_ToolStripMenuItem_ImagePlatform, bradavel.windows._Variables.static_ToolStripMenuItem_ImageColor, bradavel.windows._Variables.static_ToolStripMenuItem_ImageSize);
                        m.Click += ToolStripMenuItem_RemoveReportFromGroup_Click;
                        ToolStripMenuItem_RemoveReportFromGroup.DropDownItems.Add(m);
                    }
                }

                // Group alone: only the group edit and delete items stay visible, with the group
                // name in their texts. The report texts lose their name suffix. The add and remove
                // submenus are still rebuilt here, without images, although their parent items are
                // hidden.
                if (ctlNavigation_Reports.return_ItemID == 0 && ctlNavigation_Reports.return_GroupID != 0)
                {
                    ToolStripMenuItem_Preview.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_Preview.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Preview Report");
                    ToolStripMenuItem_Export.Text = private_clsLanguages.GetText("global.Export", bradavel.foundation._Variables.static_LanguageNamespace, "Export");
                    ToolStripMenuItem_ReportEdit.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Report");
                    ToolStripMenuItem_ReportDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Report");
                    ToolStripMenuItem_ReportBuild.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportBuild.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Build Report");
                    ToolStripMenuItem_AddReportToGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_AddReportToGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Add report to group");
                    ToolStripMenuItem_RemoveReportFromGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_RemoveReportFromGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Remove report from group");
                    ToolStripMenuItem_GroupEdit.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Group") + " (" + ctlNavigation_Reports.return_GroupName + ")";
                    ToolStripMenuItem_GroupDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Group") + " (" + ctlNavigation_Reports.return_GroupName + ")";

                    ToolStripMenuItem_Preview.Visible = false;
                    ToolStripMenuItem_Export.Visible = false;
                    ToolStripMenuItem_Line01.Visible = false;
                    ToolStripMenuItem_ReportEdit.Visible = false;
                    ToolStripMenuItem_ReportDelete.Visible = false;
                    ToolStripMenuItem_ReportBuild.Visible = false;
                    ToolStripMenuItem_Line02.Visible = false;
                    ToolStripMenuItem_AddReportToGroup.Visible = false;
                    ToolStripMenuItem_RemoveReportFromGroup.Visible = false;
                    ToolStripMenuItem_GroupEdit.Visible = true;
                    ToolStripMenuItem_GroupDelete.Visible = true;

                    ToolStripMenuItem_AddReportToGroup.DropDownItems.Clear();
                    foreach (string[] s in bradavel.reporting.data._Variables.current_clsReporting.GetReportsNotInGroup(ctlNavigation_Reports.return_GroupID))
                    {
                        ToolStripMenuItem m = new ToolStripMenuItem();
                        m.Name = s[0];
                        m.Text = s[1];
                        m.Click += ToolStripMenuItem_AddReportToGroup_Click;
                        ToolStripMenuItem_AddReportToGroup.DropDownItems.Add(m);
                    }

                    ToolStripMenuItem_RemoveReportFromGroup.DropDownItems.Clear();
                    foreach (string[] s in bradavel.reporting.data._Variables.current_clsReporting.GetReportsInGroup(ctlNavigation_Reports.return_GroupID))
                    {
                        ToolStripMenuItem m = new ToolStripMenuItem();
                        m.Name = s[0];
                        m.Text = s[1];
                        m.Click += ToolStripMenuItem_RemoveReportFromGroup_Click;
                        ToolStripMenuItem_RemoveReportFromGroup.DropDownItems.Add(m);
                    }
                }

                // Empty space: every item is hidden and both submenus are emptied, so the menu has
                // no visible entries. All texts go back to their plain forms without names.
                if (ctlNavigation_Reports.return_ItemID == 0 && ctlNavigation_Reports.return_GroupID == 0)
                {
                    ToolStripMenuItem_Preview.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_Preview.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Preview Report");
                    ToolStripMenuItem_Export.Text = private_clsLanguages.GetText("global.Export", bradavel.foundation._Variables.static_LanguageNamespace, "Export");
                    ToolStripMenuItem_ReportEdit.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Report");
                    ToolStripMenuItem_ReportDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Report");
                    ToolStripMenuItem_ReportBuild.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportBuild.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Build Report");
                    ToolStripMenuItem_AddReportToGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_AddReportToGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Add report to group");
                    ToolStripMenuItem_RemoveReportFromGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_RemoveReportFromGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Remove report from group");
                    ToolStripMenuItem_GroupEdit.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Group");
                    ToolStripMenuItem_GroupDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Group");

                    ToolStripMenuItem_Preview.Visible = false;
                    ToolStripMenuItem_Export.Visible = false;
                    ToolStripMenuItem_Line01.Visible = false;
                    ToolStripMenuItem_ReportEdit.Visible = false;
                    ToolStripMenuItem_ReportDelete.Visible = false;
                    ToolStripMenuItem_ReportBuild.Visible = false;
                    ToolStripMenuItem_Line02.Visible = false;
                    ToolStripMenuItem_AddReportToGroup.Visible = false;
                    ToolStripMenuItem_RemoveReportFromGroup.Visible = false;
                    ToolStripMenuItem_GroupEdit.Visible = false;
                    ToolStripMenuItem_GroupDelete.Visible = false;

                    ToolStripMenuItem_AddReportToGroup.DropDownItems.Clear();
                    ToolStripMenuItem_RemoveReportFromGroup.DropDownItems.Clear();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Creates a report in two dialogs: first pick the group from GetGroups, then enter the
        /// name. Cancelling either dialog ends the action without creating anything.
        /// </summary>
        private void ctlButton_CreateReport_Click(object sender, EventArgs e)
        {
            try
            {
                frmListSelector frmListSelector = new frmListSelector();
                frmListSelector.input_Description = private_clsLanguages.GetText("global.SelectGroup", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Select group");
                frmListSelector.input_Parent = base.MdiParent;
                frmListSelector.input_DoCenterForm = true;
                frmListSelector.input_List = bradavel.reporting.data._Variables.current_clsReporting.GetGroups();
                // The list selector's return_ID after OK is the ID of the chosen group, and it is
                // passed to CreateReport.
                if (frmListSelector.ShowDialog() == DialogResult.OK)        
                {
                    frmInput input = new frmInput();
                    input.input_Text = "";
                    input.input_Description = private_clsLanguages.GetText("frmStart.CreateReport.Description", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Please enter the name of the new Report");
                    input.input_Parent = base.MdiParent;
                    input.input_DoCenterForm = true;
                    if (input.ShowDialog() == DialogResult.OK)
                    {
                        string msg = "";
                        
                        // An empty msg means success and the navigation is rebuilt. Any other msg
                        // is shown as a message box titled with the application name, and the
                        // navigation is left as it was.
                        bradavel.reporting.data._Variables.current_clsReporting.CreateReport(input.return_Text,frmListSelector.return_ID, out msg);

                        if (msg != "")
                        {
                            MessageBox.Show(msg, bradavel.foundation._Variables.static_Name);
                        }
                        else
                        {
                            this.LoadNavigation(false);
                        }
                    }
                }


            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Asks for a group name in an empty input dialog and creates the group. As with reports, a
        /// non-empty msg is shown and stops the reload, and Cancel does nothing.
        /// </summary>
        private void ctlButton_CreateGroup_Click(object sender, EventArgs e)
        {
            try
            {
                frmInput input = new frmInput();
                input.input_Text = "";
                input.input_Description = private_clsLanguages.GetText("frmStart.CreateGroup.Description", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Please enter the name of the new Group");
                input.input_Parent = base.MdiParent;
                input.input_DoCenterForm = true;
                if (input.ShowDialog() == DialogResult.OK)
                {
                    string msg = "";
                    bradavel.reporting.data._Variables.current_clsReporting.CreateGroup(input.return_Text, out msg);

                    if (msg != "")
                    {
                        MessageBox.Show(msg, bradavel.foundation._Variables.static_Name);
                    }
                    else
                    {
                        this.LoadNavigation(false);
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Opens the report builder with no report file. Compare
        /// ToolStripMenuItem_BuildReport_Click, which passes the selected report's file path.
        /// </summary>
        private void ctlButton_ReportBuilder_Click(object sender, EventArgs e)
        {
            try
            {
                string msg = "";
               
                bradavel.reporting.data._Variables.current_clsReporting.StartReportBuilder(out msg);   

                if (msg != "")
                {
                    MessageBox.Show(msg, bradavel.foundation._Variables.static_Name);
                }              
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }


        /// <summary>
        /// Exports the selected report. The user picks an export type and then a target file, and
        /// both dialogs must return OK. With no selected report the click does nothing.
        /// </summary>
        private void ToolStripMenuItem_Export_Click(object sender, EventArgs e)
        {
           try
            {
                if (private_SelectedReport != null)
                {
                    frmListSelector frmListSelector = new frmListSelector();
                    frmListSelector.input_Description = private_clsLanguages.GetText("global.SelectExportType", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Select export type");
                    frmListSelector.input_Parent = base.MdiParent;
                    frmListSelector.input_DoCenterForm = true;
                    frmListSelector.input_List = bradavel.reporting.data._Variables.current_clsReporting.GetExportTypes();
                    if (frmListSelector.ShowDialog() == DialogResult.OK)
                    {
                        SaveFileDialog m = new SaveFileDialog();
                        // The file filter is built from the chosen type's text. For example, if
                        // the type text is "PDF" and the "global.File" text is "File", the filter
                        // becomes "PDF File|*.pdf": the description keeps the original case, and
                        // the extension is lowercased.
                        m.Filter = frmListSelector.return_Text + " " + private_clsLanguages.GetText("global.File", bradavel.foundation._Variables.static_LanguageNamespace, "File") + "|*." + frmListSelector.return_Text.ToLower();
                        m.Title = private_clsLanguages.GetText("global.ExportReportTo", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Export report to");

                        // Settings key for the last export folder. It is built from the form's
                        // type name and Name, so each form type keeps its own folder.
                        string name = base.GetType().FullName + "." + base.Name + ".ToolStripMenuItem_Export_Click.path";
                        if (private_clsSettings.GetSetting("string", name).ToString() != "")
                        {
                            m.InitialDirectory = private_clsSettings.GetSetting("string", name).ToString();
                        }

                        
                        if (m.ShowDialog() == DialogResult.OK)
                        {
                            // The folder is stored before the export runs, so it is remembered
                            // even when Export returns an error message.
                            private_clsSettings.SetSetting("string", name, Path.GetDirectoryName(m.FileName));

                            string msg = "";
                            private_SelectedReport.Export(m.FileName, out msg);

                            if (msg != "")
                            {
                                MessageBox.Show(msg, bradavel.foundation._Variables.static_Name);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Renames the report under the navigation's current item. The input is prefilled with the
        /// current name.
        /// </summary>
        private void ToolStripMenuItem_ReportEdit_Click(object sender, EventArgs e)
        {
            try
            {
                frmInput input = new frmInput();
                input.input_Text = ctlNavigation_Reports.return_ItemName;
                input.input_Description = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportEdit_Click.Description", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Report") + " - " + ctlNavigation_Reports.return_ItemName;
                input.input_Parent = base.MdiParent;
                input.input_DoCenterForm = true;
                if (input.ShowDialog() == DialogResult.OK)
                {    
                    // If the name is unchanged, the method returns without calling EditReport and
                    // without reloading the navigation.
                    if (input.return_Text == ctlNavigation_Reports.return_ItemName)
                    {
                        return;
                    }

                    string msg = "";
                    // The new name and the navigation's item ID go to the shared reporting object.
                    // A returned message is shown instead of reloading, as in the create actions.
                    bradavel.reporting.data._Variables.current_clsReporting.EditReport(input.return_Text, ctlNavigation_Reports.return_ItemID, out msg);

                    if (msg != "")
                    {
                        MessageBox.Show(msg, bradavel.foundation._Variables.static_Name);
                    }
                    else
                    {
                        this.LoadNavigation(false);
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Deletes the current report after a Yes/No question, with Yes as the default button
        /// (Button1). The question text ends with the report name.
        /// </summary>
        private void ToolStripMenuItem_ReportDelete_Click(object sender, EventArgs e)
        {
            try
            {
                if (MessageBox.Show(private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportDelete_Click.Question", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Are you sure you like to delete the Report") + " - " + ctlNavigation_Reports.return_ItemName + " ?", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                {
                    // DeleteReport returns no message, so the navigation is always rebuilt after
                    // it unless it throws.
                    bradavel.reporting.data._Variables.current_clsReporting.DeleteReport(ctlNavigation_Reports.return_ItemID);
                    this.LoadNavigation(false);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Opens the report builder on the selected report's file. Nothing happens when no report
        /// is selected or when ReportPathFile is empty.
        /// </summary>
        private void ToolStripMenuItem_BuildReport_Click(object sender, EventArgs e)
        {
            try
            {
                if (private_SelectedReport != null)
                {
                    if (private_SelectedReport.ReportPathFile!="")
                    {
                        string message = "";
                        bradavel.reporting.data._Variables.current_clsReporting.StartReportBuilder(private_SelectedReport.ReportPathFile, out message);
                        if (message != "")
                        {
                            MessageBox.Show(message, bradavel.foundation._Variables.static_Name);
                        }                     
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Handler for each entry in the add submenu. The group comes from the navigation's current
        /// GroupID, and the report ID is parsed from the clicked entry's Name, which
        /// ctlNavigation_Reports_MouseDown set from s[0].
        /// </summary>
        private void ToolStripMenuItem_AddReportToGroup_Click(object sender, EventArgs e)
        {
            try
            {
                bradavel.reporting.data._Variables.current_clsReporting.AddReportToGroup(this.ctlNavigation_Reports.return_GroupID, Convert.ToInt32(((ToolStripMenuItem)sender).Name));
                this.LoadNavigation(false);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Handler for each entry in the remove submenu. It reads the same two IDs as the add
        /// handler, then rebuilds the navigation.
        /// </summary>
        private void ToolStripMenuItem_RemoveReportFromGroup_Click(object sender, EventArgs e)
        {
            try
            {
                bradavel.reporting.data._Variables.current_clsReporting.RemoveReportFromGroup(this.ctlNavigation_Reports.return_GroupID, Convert.ToInt32(((ToolStripMenuItem)sender).Name));
                this.LoadNavigation(false);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Renames the current group. It is prefilled with the group name, skips the update when
        /// the name is unchanged, and shows any returned message instead of reloading.
        /// </summary>
        private void ToolStripMenuItem_GroupEdit_Click(object sender, EventArgs e)
        {
            try
            {
                frmInput input = new frmInput();
                input.input_Text = this.ctlNavigation_Reports.return_GroupName;
                input.input_Description = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Group") + " - " + this.ctlNavigation_Reports.return_GroupName;
                input.input_Parent = base.MdiParent;
                input.input_DoCenterForm = true;
                if (input.ShowDialog() == DialogResult.OK)
                {
                    if (input.return_Text == ctlNavigation_Reports.return_GroupName)
                    {
                        return;
                    }

                    string msg = "";
                    bradavel.reporting.data._Variables.current_clsReporting.EditGroup(input.return_Text, ctlNavigation_Reports.return_GroupID, out msg);

                    if (msg != "")
                    {
                        MessageBox.Show(msg, bradavel.foundation._Variables.static_Name);
                    }
                    else
                    {
                        this.LoadNavigation(false);
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Deletes the current group after a Yes/No question with Yes as the default. The
        /// navigation is then rebuilt from the reloaded data.
        /// </summary>
        private void ToolStripMenuItem_GroupDelete_Click(object sender, EventArgs e)
        {
            try
            {
                if (MessageBox.Show(private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupDelete_Click.Question", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Are you sure you like to delete the Group") + " - " + ctlNavigation_Reports.return_GroupName + " ?", bradavel.foundation._Variables.static_Name, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) == DialogResult.Yes)
                {
                    bradavel.reporting.data._Variables.current_clsReporting.DeleteGroup(ctlNavigation_Reports.return_GroupID);
                    this.LoadNavigation(false);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Takes the report the navigation points at as the selected report and shows its settings.
        /// sender and e are null when called by hand; the navigation's return fields say which
        /// report is meant. A group or an empty spot clears the selection.
        /// </summary>
        private void ctlNavigation_Reports_ItemClick(object sender, Infragistics.Win.UltraWinExplorerBar.ItemEventArgs e)
        {
            try
            {
                // The selection is cleared before the new report is built. If the clsReport
                // constructor throws, the field stays null, and preview, export and build do
                // nothing.
                private_SelectedReport = null;
                if (ctlNavigation_Reports.return_ItemID != 0)
                {
                    // The report is built on the shared data object, passed by ref, for the
                    // navigation's current item ID.
                    private_SelectedReport = new clsReport(ref bradavel.data._Variables.current_clsData, ctlNavigation_Reports.return_ItemID);
                }

                // Unbinding makes the grid read the tables of the new report in Load.
                this.ctlGrid_Settings.DataSource = null;
                // For a group or empty spot the grid stays unbound and nothing else is configured.
                if (private_SelectedReport == null)
                {
                    return;
                }

                // The settings of a report are its detail rows: Settings under SettingKeys, with
                // the data set name in Filter01.
                this.ctlGrid_Settings.input_clsData = bradavel.data._Variables.current_clsData;
                // The grid is reconfigured on every call with the same table names. Only
                // input_ParentID changes between reports.
                this.ctlGrid_Settings.input_Parent = this;
                this.ctlGrid_Settings.input_FilterCount = 1;
                this.ctlGrid_Settings.return_clsDetailTables.input_ParentID = ctlNavigation_Reports.return_ItemID;
                // The database comes from the shared data object by the reporting module's static
                // database name. Every schema input below uses the same reporting schema.
                this.ctlGrid_Settings.return_clsDetailTables.input_Database = bradavel.data._Variables.current_clsData.GetDatabase(bradavel.reporting.data._Variables.static_Database);
                this.ctlGrid_Settings.return_clsDetailTables.input_Schema = bradavel.reporting.data._Variables.static_Schema;
                this.ctlGrid_Settings.return_clsDetailTables.input_DataTypes_Schema = bradavel.reporting.data._Variables.static_Schema;
                this.ctlGrid_Settings.return_clsDetailTables.input_DataTypes_Table = bradavel.reporting.data._Variables.static_table_DataTypes;
                this.ctlGrid_Settings.return_clsDetailTables.input_Parent_Schema = bradavel.reporting.data._Variables.static_Schema;
                this.ctlGrid_Settings.return_clsDetailTables.input_Parent_Table = bradavel.reporting.data._Variables.static_table_Reports;
                // Column names are passed already wrapped in square brackets. The details, key
                // texts and key values tables all link to the setting keys through the
                // [FK_SettingKey] column.
                this.ctlGrid_Settings.return_clsDetailTables.input_Parent_Column_Text = "[Report]";
                this.ctlGrid_Settings.return_clsDetailTables.input_Details_Table = bradavel.reporting.data._Variables.static_table_Settings;
                this.ctlGrid_Settings.return_clsDetailTables.input_Details_Column_FK_DetailKey = "[FK_SettingKey]";
                this.ctlGrid_Settings.return_clsDetailTables.input_DetailKeys_Table = bradavel.reporting.data._Variables.static_table_SettingKeys;
                this.ctlGrid_Settings.return_clsDetailTables.input_DetailKeyTexts_Table = bradavel.reporting.data._Variables.static_table_SettingKeyTexts;
                this.ctlGrid_Settings.return_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey = "[FK_SettingKey]";
                this.ctlGrid_Settings.return_clsDetailTables.input_DetailKeyValues_Table = bradavel.reporting.data._Variables.static_table_SettingKeyValues;
                this.ctlGrid_Settings.return_clsDetailTables.input_DetailKeyValues_Column_FK_DetailKey = "[FK_SettingKey]";

                // Load reads the data for the inputs set above, and SetLayout is applied to the
                // loaded grid afterwards.
                this.ctlGrid_Settings.Load();
                this.ctlGrid_Settings.SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Shows the selected report in the report viewer; without a selected report the click
        /// does nothing.
        /// </summary>
        private void ToolStripMenuItem_Preview_Click(object sender, EventArgs e)
        {
            try
            {
                if (private_SelectedReport != null)
                {
                    // A new viewer is created and shown non-modally for each click, so several
                    // previews can be open at once. Each one is bound to the report that was
                    // selected when it was opened.
                    bradavel.reporting.windows.forms.frmReportViewer frmReportViewer = new bradavel.reporting.windows.forms.frmReportViewer();
                    frmReportViewer.input_clsReport = private_SelectedReport;
                    frmReportViewer.input_Parent = base.MdiParent;
                    frmReportViewer.input_DoCenterForm = true;
                    frmReportViewer.Show();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Reads groups and reports again and fills the navigation with them: the groups from the
        /// Groups table, the reports from the reports-with-groups view. With _Merge the entries
        /// already shown are kept and brought up to date; otherwise the navigation is rebuilt.
        /// </summary>
        private void LoadNavigation(bool _Merge)
        {
            // LoadData refreshes the shared tables first, so the copies below reflect the latest
            // data.
            bradavel.reporting.data._Variables.current_clsReporting.LoadData();

            System.Data.DataSet _DataSet = new System.Data.DataSet();
            // Copy is needed because a DataTable can belong to only one DataSet, and adding the
            // shared table itself would throw. The copies also leave the navigation working on its
            // own snapshot.
            _DataSet.Tables.Add(bradavel.reporting.data._Variables.current_clsReporting.return_DataTable_Groups.Copy());
            _DataSet.Tables.Add(bradavel.reporting.data._Variables.current_clsReporting.return_DataTable_ReportsWithGroups.Copy());

            this.ctlNavigation_Reports.input_DataSet = _DataSet;
            // Table 0 holds the groups and table 1 the reports. Their names are read from the
            // copies, so the navigation follows whatever names the reporting object gives its
            // tables.
            this.ctlNavigation_Reports.input_GroupsTableName = _DataSet.Tables[0].TableName;
            this.ctlNavigation_Reports.input_GroupsAttributeName = "Group";
            this.ctlNavigation_Reports.input_ItemsTableName = _DataSet.Tables[1].TableName;
            this.ctlNavigation_Reports.input_ItemsAttributeName = "Report";

            // Merge updates the entries already shown, while Load rebuilds them. Every call in
            // this form passes false.
            if (_Merge)
            {
                this.ctlNavigation_Reports.Merge();
            }
            else
            {
                this.ctlNavigation_Reports.Load();
            }
        }








        #region Methods

        #region SetLayout

        /// <summary>
        /// Applies sizes, colors and images to the buttons, the splitter and the context menu.
        /// Colors come from clsLayout under "frmStart." keys, and the control's current value is
        /// passed with each key.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                // The Left button of the form's button bar is hidden; only Right (Close) is used.
                this.ctlButton_Left.Visible = false;

                //Button
                this.ctlButton_CreateReport.Size = new System.Drawing.Size(80, 80);
                // Each button is sized to 80 by 80 before its own SetLayout call. Text alignment,
                // colors and images are set after that call: text at the top center and a small
                // image at the bottom left.
                this.ctlButton_CreateReport.SetLayout();
                this.ctlButton_CreateReport.TextAlign = ContentAlignment.TopCenter;
                // The current color is passed as the value for GetLayout, and the returned object
                // is cast to Color, so the layout entry for this key must hold a Color.
                this.ctlButton_CreateReport.FlatAppearance.MouseOverBackColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateReport.FlatAppearance.MouseOverBackColor", this.ctlButton_CreateReport.FlatAppearance.MouseOverBackColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateReport.BackColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateReport.BackColor", this.ctlButton_CreateReport.BackColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateReport.ForeColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateReport.ForeColor", this.ctlButton_CreateReport.ForeColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateReport.Image = bradavel.reporting.foundation.resources.Resources.reporting_report_add_small;
                this.ctlButton_CreateReport.ImageAlign = ContentAlignment.BottomLeft;

                //Button
                this.ctlButton_CreateGroup.Size = new System.Drawing.Size(80, 80);
                this.ctlButton_CreateGroup.SetLayout();
                this.ctlButton_CreateGroup.TextAlign = ContentAlignment.TopCenter;
                this.ctlButton_CreateGroup.FlatAppearance.MouseOverBackColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateGroup.FlatAppearance.MouseOverBackColor", this.ctlButton_CreateGroup.FlatAppearance.MouseOverBackColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateGroup.BackColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateGroup.BackColor", this.ctlButton_CreateGroup.BackColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateGroup.ForeColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_CreateGroup.ForeColor", this.ctlButton_CreateGroup.ForeColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_CreateGroup.Image = bradavel.reporting.foundation.resources.Resources.reporting_group_add_small;
                this.ctlButton_CreateGroup.ImageAlign = ContentAlignment.BottomLeft;

                //Button
                this.ctlButton_ReportBuilder.Size = new System.Drawing.Size(80, 80);
                this.ctlButton_ReportBuilder.SetLayout();
                this.ctlButton_ReportBuilder.TextAlign = ContentAlignment.TopCenter;
                this.ctlButton_ReportBuilder.FlatAppearance.MouseOverBackColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_ReportBuilder.FlatAppearance.MouseOverBackColor", this.ctlButton_ReportBuilder.FlatAppearance.MouseOverBackColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_ReportBuilder.BackColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_ReportBuilder.BackColor", this.ctlButton_ReportBuilder.BackColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_ReportBuilder.ForeColor = (Color)private_clsLayout.GetLayout("frmStart.ctlButton_ReportBuilder.ForeColor", this.ctlButton_ReportBuilder.ForeColor, bradavel.reporting.windows._Variables.static_LayoutNamespace);
                this.ctlButton_ReportBuilder.Image = bradavel.reporting.foundation.resources.Resources.reporting_reportbuilder_small;
                this.ctlButton_ReportBuilder.ImageAlign = ContentAlignment.BottomLeft;

                //SplitContainer
                this.splitContainer_Start.SplitterWidth = 1;
                // With SplitterWidth 1 the splitter is a one-pixel strip, colored by the layout
                // key or white when passed as the value.
                this.splitContainer_Start.BackColor = (Color)private_clsLayout.GetLayout("frmStart.splitContainer_Start.BackColor", Color.White, bradavel.reporting.windows._Variables.static_LayoutNamespace);

                //ContextMenuStrip
                this.ToolStripMenuItem_Preview.Image = bradavel.reporting.foundation.resources.Resources.reporting_report_preview_color;
                // The menu images are set only here, while ctlNavigation_Reports_MouseDown
                // rewrites the menu texts and visibility on every press.
                this.ToolStripMenuItem_Export.Image = bradavel.reporting.foundation.resources.Resources.reporting_export_color;
                this.ToolStripMenuItem_ReportEdit.Image = bradavel.reporting.foundation.resources.Resources.reporting_report_edit_color;
                this.ToolStripMenuItem_ReportDelete.Image = bradavel.reporting.foundation.resources.Resources.reporting_report_delete_color;
                this.ToolStripMenuItem_ReportBuild.Image = bradavel.reporting.foundation.resources.Resources.reporting_reportbuilder_color;
                this.ToolStripMenuItem_AddReportToGroup.Image = bradavel.reporting.foundation.resources.Resources.reporting_group_add_report_color;
                this.ToolStripMenuItem_RemoveReportFromGroup.Image = bradavel.reporting.foundation.resources.Resources.reporting_group_remove_report_color;
                this.ToolStripMenuItem_GroupEdit.Image = bradavel.reporting.foundation.resources.Resources.reporting_group_edit_color;
                this.ToolStripMenuItem_GroupDelete.Image = bradavel.reporting.foundation.resources.Resources.reporting_group_delete_color;
                
                
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion // SetLayout

        #region SetTexts

        /// <summary>
        /// Sets the language texts of a form.
        /// </summary>
        public void SetTexts()
        {
            try
            {
                
                // With an MDI container, the title ends with " (#n)", where n is the upper bound
                // of MdiChildren plus one, which is the number of children. For example, three
                // open children give upper bound 2 and "(#3)"; with none, GetUpperBound returns -1
                // and the result is "(#0)".
                if (_Variables.static_MDIContainer != null)
                {
                    this.Text = new clsStart().return_PlugInName + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + _Variables.static_PlugInVersion + " (#" + Convert.ToString(Convert.ToInt32(_Variables.static_MDIContainer.MdiChildren.GetUpperBound(0).ToString()) + 1)+ ")";
                }
                else
                {
                    // Without an MDI container, the title is only the plug-in name, the version
                    // text and the version.
                    this.Text = new clsStart().return_PlugInName + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + _Variables.static_PlugInVersion;
                }

                // The Right button is labelled with the global Close text, matching its handler,
                // which closes the form.
                this.ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
                this.ctlButton_CreateReport.Text = private_clsLanguages.GetText("frmStart.ctlButton_CreateReport.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Create Report");
                this.ctlButton_CreateGroup.Text = private_clsLanguages.GetText("frmStart.ctlButton_CreateGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Create Group");
                this.ctlButton_ReportBuilder.Text = private_clsLanguages.GetText("frmStart.ctlButton_ReportBuilder.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Report Builder");
                // Menu texts are set here in their plain form without names;
                // ctlNavigation_Reports_MouseDown appends report or group names when the menu
                // opens.
                ToolStripMenuItem_Preview.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_Preview.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Preview Report");
                ToolStripMenuItem_Export.Text = private_clsLanguages.GetText("global.Export", bradavel.foundation._Variables.static_LanguageNamespace, "Export");
                ToolStripMenuItem_ReportEdit.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Report");
                ToolStripMenuItem_ReportDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Report");
                ToolStripMenuItem_ReportBuild.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_ReportBuild.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Build Report");
                ToolStripMenuItem_AddReportToGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_AddReportToGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Add report to group");
                ToolStripMenuItem_RemoveReportFromGroup.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_RemoveReportFromGroup.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Remove report from group");
                ToolStripMenuItem_GroupEdit.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupEdit.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Edit Group");
                ToolStripMenuItem_GroupDelete.Text = private_clsLanguages.GetText("frmStart.ToolStripMenuItem_GroupDelete.Text", bradavel.reporting.foundation._Variables.static_LanguageNamespace, "Delete Group");
                

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion // SetTexts

        #region Dispose

        /// <summary>
        /// Disposes the designer's component container, which owns the context menu, and then lets
        /// the base form dispose itself and its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion // Dispose

        #endregion //Methods

        #region Component Designer generated code

        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #region InitializeComponent

        /// <summary> 
        /// Initialize the designer fields and variables.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            this.splitContainer_Start = new System.Windows.Forms.SplitContainer();
            this.ctlNavigation_Reports = new bradavel.windows.controls.ctlNavigation();
            this.contextMenuStrip_Start = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ToolStripMenuItem_Preview = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Export = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Line01 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem_ReportEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_ReportDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_ReportBuild = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Line02 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem_AddReportToGroup = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_RemoveReportFromGroup = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_GroupEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_GroupDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.ctlGrid_Settings = new bradavel.windows.controls.grids.ctlGridDetailsOnline();
            this.ctlButton_CreateGroup = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_CreateReport = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_ReportBuilder = new bradavel.windows.controls.buttons.ctlButton();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Start)).BeginInit();
            this.splitContainer_Start.Panel1.SuspendLayout();
            this.splitContainer_Start.Panel2.SuspendLayout();
            this.splitContainer_Start.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlNavigation_Reports)).BeginInit();
            this.contextMenuStrip_Start.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGrid_Settings)).BeginInit();
            this.SuspendLayout();
            // 
            // splitContainer_Start
            // 
            this.splitContainer_Start.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer_Start.Location = new System.Drawing.Point(3, 98);
            this.splitContainer_Start.Name = "splitContainer_Start";
            // 
            // splitContainer_Start.Panel1
            // 
            this.splitContainer_Start.Panel1.Controls.Add(this.ctlNavigation_Reports);
            // 
            // splitContainer_Start.Panel2
            // 
            this.splitContainer_Start.Panel2.Controls.Add(this.ctlGrid_Settings);
            this.splitContainer_Start.Size = new System.Drawing.Size(631, 223);
            this.splitContainer_Start.SplitterDistance = 210;
            this.splitContainer_Start.TabIndex = 3;
            this.splitContainer_Start.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitContainer_Start_SplitterMoved);
            // 
            // ctlNavigation_Reports
            // 
            appearance1.FontData.Name = "Arial";
            this.ctlNavigation_Reports.Appearance = appearance1;
            this.ctlNavigation_Reports.ContextMenuStrip = this.contextMenuStrip_Start;
            this.ctlNavigation_Reports.Dock = System.Windows.Forms.DockStyle.Fill;
            appearance2.FontData.Name = "Arial";
            this.ctlNavigation_Reports.GroupSettings.AppearancesLarge.Appearance = appearance2;
            appearance3.FontData.Name = "Arial";
            this.ctlNavigation_Reports.GroupSettings.AppearancesLarge.HeaderAppearance = appearance3;
            appearance4.FontData.Name = "Arial";
            this.ctlNavigation_Reports.GroupSettings.AppearancesSmall.Appearance = appearance4;
            appearance5.FontData.Name = "Arial";
            this.ctlNavigation_Reports.GroupSettings.AppearancesSmall.HeaderAppearance = appearance5;
            this.ctlNavigation_Reports.GroupSettings.HotTracking = Infragistics.Win.DefaultableBoolean.True;
            appearance6.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesLarge.ActiveAppearance = appearance6;
            appearance7.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesLarge.Appearance = appearance7;
            appearance8.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesLarge.CheckedAppearance = appearance8;
            appearance9.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesLarge.HotTrackAppearance = appearance9;
            appearance10.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesSmall.ActiveAppearance = appearance10;
            appearance11.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesSmall.Appearance = appearance11;
            appearance12.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesSmall.CheckedAppearance = appearance12;
            appearance13.FontData.Name = "Arial";
            this.ctlNavigation_Reports.ItemSettings.AppearancesSmall.HotTrackAppearance = appearance13;
            this.ctlNavigation_Reports.ItemSettings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.Underline;
            this.ctlNavigation_Reports.Location = new System.Drawing.Point(0, 0);
            this.ctlNavigation_Reports.Name = "ctlNavigation_Reports";
            this.ctlNavigation_Reports.Size = new System.Drawing.Size(210, 223);
            this.ctlNavigation_Reports.TabIndex = 0;
            this.ctlNavigation_Reports.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            this.ctlNavigation_Reports.ItemClick += new Infragistics.Win.UltraWinExplorerBar.ItemClickEventHandler(this.ctlNavigation_Reports_ItemClick);
            this.ctlNavigation_Reports.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ctlNavigation_Reports_MouseDown);
            // 
            // contextMenuStrip_Start
            // 
            this.contextMenuStrip_Start.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem_Preview,
            this.ToolStripMenuItem_Export,
            this.ToolStripMenuItem_Line01,
            this.ToolStripMenuItem_ReportEdit,
            this.ToolStripMenuItem_ReportDelete,
            this.ToolStripMenuItem_ReportBuild,
            this.ToolStripMenuItem_Line02,
            this.ToolStripMenuItem_AddReportToGroup,
            this.ToolStripMenuItem_RemoveReportFromGroup,
            this.ToolStripMenuItem_GroupEdit,
            this.ToolStripMenuItem_GroupDelete});
            this.contextMenuStrip_Start.Name = "contextMenuStrip_Start";
            this.contextMenuStrip_Start.Size = new System.Drawing.Size(221, 236);
            // 
            // ToolStripMenuItem_Preview
            // 
            this.ToolStripMenuItem_Preview.Name = "ToolStripMenuItem_Preview";
            this.ToolStripMenuItem_Preview.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_Preview.Text = "Preview";
            this.ToolStripMenuItem_Preview.Click += new System.EventHandler(this.ToolStripMenuItem_Preview_Click);
            // 
            // ToolStripMenuItem_Export
            // 
            this.ToolStripMenuItem_Export.Name = "ToolStripMenuItem_Export";
            this.ToolStripMenuItem_Export.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_Export.Text = "Export";
            this.ToolStripMenuItem_Export.Click += new System.EventHandler(this.ToolStripMenuItem_Export_Click);
            // 
            // ToolStripMenuItem_Line01
            // 
            this.ToolStripMenuItem_Line01.Name = "ToolStripMenuItem_Line01";
            this.ToolStripMenuItem_Line01.Size = new System.Drawing.Size(217, 6);
            // 
            // ToolStripMenuItem_ReportEdit
            // 
            this.ToolStripMenuItem_ReportEdit.Name = "ToolStripMenuItem_ReportEdit";
            this.ToolStripMenuItem_ReportEdit.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_ReportEdit.Text = "Edit Report";
            this.ToolStripMenuItem_ReportEdit.Click += new System.EventHandler(this.ToolStripMenuItem_ReportEdit_Click);
            // 
            // ToolStripMenuItem_ReportDelete
            // 
            this.ToolStripMenuItem_ReportDelete.Name = "ToolStripMenuItem_ReportDelete";
            this.ToolStripMenuItem_ReportDelete.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_ReportDelete.Text = "Delete Report";
            this.ToolStripMenuItem_ReportDelete.Click += new System.EventHandler(this.ToolStripMenuItem_ReportDelete_Click);
            // 
            // ToolStripMenuItem_ReportBuild
            // 
            this.ToolStripMenuItem_ReportBuild.Name = "ToolStripMenuItem_ReportBuild";
            this.ToolStripMenuItem_ReportBuild.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_ReportBuild.Text = "Build Report";
            this.ToolStripMenuItem_ReportBuild.Click += new System.EventHandler(this.ToolStripMenuItem_BuildReport_Click);
            // 
            // ToolStripMenuItem_Line02
            // 
            this.ToolStripMenuItem_Line02.Name = "ToolStripMenuItem_Line02";
            this.ToolStripMenuItem_Line02.Size = new System.Drawing.Size(217, 6);
            // 
            // ToolStripMenuItem_AddReportToGroup
            // 
            this.ToolStripMenuItem_AddReportToGroup.Name = "ToolStripMenuItem_AddReportToGroup";
            this.ToolStripMenuItem_AddReportToGroup.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_AddReportToGroup.Text = "Add Report to Group";
            // 
            // ToolStripMenuItem_RemoveReportFromGroup
            // 
            this.ToolStripMenuItem_RemoveReportFromGroup.Name = "ToolStripMenuItem_RemoveReportFromGroup";
            this.ToolStripMenuItem_RemoveReportFromGroup.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_RemoveReportFromGroup.Text = "Remove Report from Group";
            // 
            // ToolStripMenuItem_GroupEdit
            // 
            this.ToolStripMenuItem_GroupEdit.Name = "ToolStripMenuItem_GroupEdit";
            this.ToolStripMenuItem_GroupEdit.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_GroupEdit.Text = "Edit Group";
            this.ToolStripMenuItem_GroupEdit.Click += new System.EventHandler(this.ToolStripMenuItem_GroupEdit_Click);
            // 
            // ToolStripMenuItem_GroupDelete
            // 
            this.ToolStripMenuItem_GroupDelete.Name = "ToolStripMenuItem_GroupDelete";
            this.ToolStripMenuItem_GroupDelete.Size = new System.Drawing.Size(220, 22);
            this.ToolStripMenuItem_GroupDelete.Text = "Delete Group";
            this.ToolStripMenuItem_GroupDelete.Click += new System.EventHandler(this.ToolStripMenuItem_GroupDelete_Click);
            // 
            // ctlGrid_Settings
            // 
            appearance15.BackColor = System.Drawing.SystemColors.Window;
            appearance15.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGrid_Settings.DisplayLayout.Appearance = appearance15;
            this.ctlGrid_Settings.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGrid_Settings.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance16.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance16.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance16.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGrid_Settings.DisplayLayout.GroupByBox.Appearance = appearance16;
            appearance17.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGrid_Settings.DisplayLayout.GroupByBox.BandLabelAppearance = appearance17;
            this.ctlGrid_Settings.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGrid_Settings.DisplayLayout.GroupByBox.Hidden = true;
            appearance18.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance18.BackColor2 = System.Drawing.SystemColors.Control;
            appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance18.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGrid_Settings.DisplayLayout.GroupByBox.PromptAppearance = appearance18;
            this.ctlGrid_Settings.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGrid_Settings.DisplayLayout.MaxRowScrollRegions = 1;
            appearance19.BackColor = System.Drawing.SystemColors.Window;
            appearance19.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGrid_Settings.DisplayLayout.Override.ActiveCellAppearance = appearance19;
            appearance20.BackColor = System.Drawing.SystemColors.Highlight;
            appearance20.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGrid_Settings.DisplayLayout.Override.ActiveRowAppearance = appearance20;
            this.ctlGrid_Settings.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGrid_Settings.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance21.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGrid_Settings.DisplayLayout.Override.CardAreaAppearance = appearance21;
            appearance22.BorderColor = System.Drawing.Color.Silver;
            appearance22.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGrid_Settings.DisplayLayout.Override.CellAppearance = appearance22;
            this.ctlGrid_Settings.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGrid_Settings.DisplayLayout.Override.CellPadding = 0;
            appearance23.BackColor = System.Drawing.SystemColors.Control;
            appearance23.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance23.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance23.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGrid_Settings.DisplayLayout.Override.GroupByRowAppearance = appearance23;
            appearance24.TextHAlignAsString = "Left";
            this.ctlGrid_Settings.DisplayLayout.Override.HeaderAppearance = appearance24;
            this.ctlGrid_Settings.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGrid_Settings.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance25.BackColor = System.Drawing.SystemColors.Window;
            appearance25.BorderColor = System.Drawing.Color.Silver;
            this.ctlGrid_Settings.DisplayLayout.Override.RowAppearance = appearance25;
            this.ctlGrid_Settings.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance26.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGrid_Settings.DisplayLayout.Override.TemplateAddRowAppearance = appearance26;
            this.ctlGrid_Settings.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGrid_Settings.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGrid_Settings.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGrid_Settings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlGrid_Settings.Location = new System.Drawing.Point(0, 0);
            this.ctlGrid_Settings.Name = "ctlGrid_Settings";
            this.ctlGrid_Settings.Size = new System.Drawing.Size(417, 223);
            this.ctlGrid_Settings.TabIndex = 0;
            this.ctlGrid_Settings.Text = "ctlGridDataSet1";
            // 
            // ctlButton_CreateGroup
            // 
            this.ctlButton_CreateGroup.Location = new System.Drawing.Point(3, 12);
            this.ctlButton_CreateGroup.Name = "ctlButton_CreateGroup";
            this.ctlButton_CreateGroup.Size = new System.Drawing.Size(80, 80);
            this.ctlButton_CreateGroup.TabIndex = 7;
            this.ctlButton_CreateGroup.Text = "Create Group";
            this.ctlButton_CreateGroup.UseVisualStyleBackColor = true;
            this.ctlButton_CreateGroup.Click += new System.EventHandler(this.ctlButton_CreateGroup_Click);
            // 
            // ctlButton_CreateReport
            // 
            this.ctlButton_CreateReport.Location = new System.Drawing.Point(89, 12);
            this.ctlButton_CreateReport.Name = "ctlButton_CreateReport";
            this.ctlButton_CreateReport.Size = new System.Drawing.Size(80, 80);
            this.ctlButton_CreateReport.TabIndex = 6;
            this.ctlButton_CreateReport.Text = "Create Report";
            this.ctlButton_CreateReport.UseVisualStyleBackColor = true;
            this.ctlButton_CreateReport.Click += new System.EventHandler(this.ctlButton_CreateReport_Click);
            // 
            // ctlButton_ReportBuilder
            // 
            this.ctlButton_ReportBuilder.Location = new System.Drawing.Point(175, 12);
            this.ctlButton_ReportBuilder.Name = "ctlButton_ReportBuilder";
            this.ctlButton_ReportBuilder.Size = new System.Drawing.Size(80, 80);
            this.ctlButton_ReportBuilder.TabIndex = 8;
            this.ctlButton_ReportBuilder.Text = "Report Builder";
            this.ctlButton_ReportBuilder.UseVisualStyleBackColor = true;
            this.ctlButton_ReportBuilder.Click += new System.EventHandler(this.ctlButton_ReportBuilder_Click);
            // 
            // frmStart
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(637, 354);
            this.Controls.Add(this.ctlButton_ReportBuilder);
            this.Controls.Add(this.ctlButton_CreateGroup);
            this.Controls.Add(this.ctlButton_CreateReport);
            this.Controls.Add(this.splitContainer_Start);
            this.Name = "frmStart";
            this.Text = "frmStart";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmStart_FormClosing);
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            this.Controls.SetChildIndex(this.splitContainer_Start, 0);
            this.Controls.SetChildIndex(this.ctlButton_CreateReport, 0);
            this.Controls.SetChildIndex(this.ctlButton_CreateGroup, 0);
            this.Controls.SetChildIndex(this.ctlButton_ReportBuilder, 0);
            this.splitContainer_Start.Panel1.ResumeLayout(false);
            this.splitContainer_Start.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Start)).EndInit();
            this.splitContainer_Start.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlNavigation_Reports)).EndInit();
            this.contextMenuStrip_Start.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGrid_Settings)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion //InitializeComponent

        #endregion //Component Designer generated code



    }

}
