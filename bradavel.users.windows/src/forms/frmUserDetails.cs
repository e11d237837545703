/*
 * A dialog that shows and edits the detail entries of one user, chosen by input_UserID, in an
 * offline details grid, and saves them when the left button is pressed. Load optionally sets the
 * button texts, shows a wait cursor and message, and calls SetLayout. Shown subscribes to the
 * static language and login events at runtime, copies the parent's icon, configures and loads the
 * grid, then ends the wait state. FormClosing removes the same two subscriptions. Each handler
 * catches its own exceptions and reports them through clsMessaging instead of rethrowing them.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;

using bradavel.data;
using bradavel.foundation;
using bradavel.languages;
using bradavel.languages.foundation;

using bradavel.layout.windows;

using bradavel.users.windows.login;

using bradavel.windows.forms.foundation;
using bradavel.windows.messaging;

namespace bradavel.users.windows.forms
{
    public class frmUserDetails : frmStandard
    {
        #region Contols

        /// <summary>
        /// Grid that holds the user's detail rows; its return_clsDetailTables object carries the
        /// table setup and performs the save.
        /// </summary>
        private bradavel.windows.controls.grids.ctlGridDetailsOffline ctlGridDetailsOffline_Details;
        #endregion

        bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

        private bradavel.users.windows.clsUsers private_windows_clsUsers = new bradavel.users.windows.clsUsers(bradavel.data._Variables.current_clsData);

        #region Input
        /// <summary>
        /// Read only when the grid is configured during Shown, so a caller must set it before the
        /// form is shown; if left at 0, that value is passed on as the parent ID.
        /// </summary>
        public int input_UserID = 0;
        public string input_User = "";
        #endregion

        #region Initialize
        public frmUserDetails()
        {
            InitializeComponent();

            // The buttons come from frmStandard, so their handlers are attached here rather than
            // in InitializeComponent.
            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }

        private void frmUserDetails_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts == true)
                {
                    SetTexts();
                }

                // The wait cursor and wait message set here stay active across the form's first
                // display and are only ended in Shown, once the grid has loaded.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                // Format
                SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void frmUserDetails_Shown(object sender, EventArgs e)
        {
            try
            {
                // These events are static, so each subscription keeps this form referenced until
                // FormClosing removes it.
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                if (input_Parent != null)
                {
                    Icon = input_Parent.Icon;
                }

                Load_ctlGridDetailsOffline_Details();

                WaitStop();
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void frmUserDetails_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    // Removing a newly created delegate works because delegate equality compares
                    // the target and the method, not the instance.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion

        #region Action
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                // When the mandatory check fails, the handler returns without saving or closing,
                // so the user can keep editing.
                if (ctlGridDetailsOffline_Details.CheckMandatorys(true) == false)
                {
                    return;
                }

                // The inner try keeps a failed save from reaching the DialogResult and Close
                // lines, so the form stays open with the entered data after the error is shown.
                try
                {
                    ctlGridDetailsOffline_Details.return_clsDetailTables.SaveData();
                }
                catch (Exception ex)
                {
                    clsMessaging.ShowError(ex, this);
                    return;
                }

                // DialogResult is set before Close so the caller can tell a completed save apart
                // from a cancel.
                DialogResult = DialogResult.OK;

                Close();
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
                // Cancel closes without saving and without setting DialogResult, so no OK result
                // is reported.
                Close();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Runs when the language changes and re-applies the button captions under the same
        /// input_WithSetTexts condition that Load uses.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (input_WithSetTexts == true)
                {
                    SetTexts();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void clsLogin_ContextSwitched()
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

        #region Methods
        protected void SetLayout()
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
        /// Each caption is looked up by key in the shared language namespace, with a literal text
        /// passed as the third argument.
        /// </summary>
        public void SetTexts()
        {
            try
            {              
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Save", bradavel.foundation._Variables.static_LanguageNamespace, "Save");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion

        #region Data
        /// <summary>
        /// Configures the grid's detail-table object and then loads it. All inputs must be set
        /// before Load, because Load reads them to fetch the rows. The parent is the users table
        /// with its user attribute as display text. The details, detail keys, key texts and key
        /// values tables all link through the same FK_DetailKey attribute.
        /// </summary>
        private void Load_ctlGridDetailsOffline_Details()
        {
            try
            {
                // Clearing the data source first detaches any earlier binding before the grid is
                // pointed at new data.
                ctlGridDetailsOffline_Details.DataSource = null;

                ctlGridDetailsOffline_Details.input_clsData = bradavel.data._Variables.current_clsData;
                ctlGridDetailsOffline_Details.input_Parent = this;
                // Ties the loaded and saved detail rows to the user selected by input_UserID.
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_ParentID = input_UserID;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_Database = bradavel.data._Variables.current_clsData.GetDatabase(bradavel.users.data._Variables.static_Database);
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_Schema = bradavel.users.data._Variables.static_Schema;
                // Data types are read from the sys schema, while the detail and parent tables both
                // use the users schema.
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_DataTypes_Schema = bradavel.users.data._Variables.static_Schema_sys;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_Parent_Schema = bradavel.users.data._Variables.static_Schema;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_Parent_Table = bradavel.users.data._Variables.static_table_Users;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_Parent_Column_Text = bradavel.users.data._Variables.static_attribute_User;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_Details_Table = bradavel.users.data._Variables.static_table_Details;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_Details_Column_FK_DetailKey = bradavel.users.data._Variables.static_attribute_FK_DetailKey;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_DetailKeys_Table = bradavel.users.data._Variables.static_table_DetailKeys;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_DetailKeyTexts_Table = bradavel.users.data._Variables.static_table_DetailKeyTexts;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_DetailKeyTexts_Column_FK_DetailKey = bradavel.users.data._Variables.static_attribute_FK_DetailKey;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_DetailKeyValues_Table = bradavel.users.data._Variables.static_table_DetailKeyValues;
                ctlGridDetailsOffline_Details.return_clsDetailTables.input_DetailKeyValues_Column_FK_DetailKey = bradavel.users.data._Variables.static_attribute_FK_DetailKey;

                // Layout is applied after Load, once the grid holds its data.
                ctlGridDetailsOffline_Details.Load();
                ctlGridDetailsOffline_Details.SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion

        #region Components
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on an explicit dispose, when disposing is
            // true, and only if any were created.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // The base class still runs on every call so the form's own window resources are
            // released.
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            this.ctlGridDetailsOffline_Details = new bradavel.windows.controls.grids.ctlGridDetailsOffline();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDetailsOffline_Details)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlGridDetailsOffline_Details
            // 
            this.ctlGridDetailsOffline_Details.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Appearance = appearance1;
            this.ctlGridDetailsOffline_Details.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDetailsOffline_Details.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance12.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance12.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDetailsOffline_Details.DisplayLayout.GroupByBox.Appearance = appearance12;
            appearance13.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDetailsOffline_Details.DisplayLayout.GroupByBox.BandLabelAppearance = appearance13;
            this.ctlGridDetailsOffline_Details.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance14.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance14.BackColor2 = System.Drawing.SystemColors.Control;
            appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance14.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDetailsOffline_Details.DisplayLayout.GroupByBox.PromptAppearance = appearance14;
            this.ctlGridDetailsOffline_Details.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridDetailsOffline_Details.DisplayLayout.MaxRowScrollRegions = 1;
            appearance2.BackColor = System.Drawing.SystemColors.Window;
            appearance2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.ActiveCellAppearance = appearance2;
            appearance3.BackColor = System.Drawing.SystemColors.Highlight;
            appearance3.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.ActiveRowAppearance = appearance3;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance4.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.CardAreaAppearance = appearance4;
            appearance5.BorderColor = System.Drawing.Color.Silver;
            appearance5.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.CellAppearance = appearance5;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.CellPadding = 0;
            appearance7.BackColor = System.Drawing.SystemColors.Control;
            appearance7.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance7.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance7.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.GroupByRowAppearance = appearance7;
            appearance8.TextHAlignAsString = "Left";
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.HeaderAppearance = appearance8;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance10.BackColor = System.Drawing.SystemColors.Window;
            appearance10.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.RowAppearance = appearance10;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance11.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridDetailsOffline_Details.DisplayLayout.Override.TemplateAddRowAppearance = appearance11;
            this.ctlGridDetailsOffline_Details.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridDetailsOffline_Details.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridDetailsOffline_Details.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridDetailsOffline_Details.Location = new System.Drawing.Point(3, 6);
            this.ctlGridDetailsOffline_Details.Name = "ctlGridDetailsOffline_Details";
            this.ctlGridDetailsOffline_Details.Size = new System.Drawing.Size(278, 221);
            this.ctlGridDetailsOffline_Details.TabIndex = 3;
            this.ctlGridDetailsOffline_Details.Text = "ctlGridDetailsOffline1";
            // 
            // frmUserDetails
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 260);
            this.Controls.Add(this.ctlGridDetailsOffline_Details);
            this.Name = "frmUserDetails";
            this.Text = "frmUserDetails";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmUserDetails_FormClosing);
            this.Load += new System.EventHandler(this.frmUserDetails_Load);
            this.Shown += new System.EventHandler(this.frmUserDetails_Shown);
            this.Controls.SetChildIndex(this.ctlGridDetailsOffline_Details, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDetailsOffline_Details)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        #endregion
    }
}
