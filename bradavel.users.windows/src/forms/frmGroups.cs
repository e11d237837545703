/*
 * Shows the groups table in an editable online grid with a Close button. Load localizes the texts,
 * starts a wait indicator and hides the left button. Shown fires after Load: it subscribes to the
 * static language-change and context-switch events, takes the parent's icon, fills the grid and
 * then ends the wait. FormClosing removes the two subscriptions that Shown added, so the static
 * events stop referring to the closed form. Every event handler catches its own exceptions and
 * reports them through clsMessaging.ShowError with this form as owner.
 */
using System;
using System.Windows.Forms;

namespace bradavel.users.windows.forms
{
    public class frmGroups : bradavel.windows.forms.foundation.frmStandard
    {
        #region events

        #region public events

        #endregion public events

        #endregion events

        #region constructors and destructors
        
        /// <summary>
        /// Click handlers are wired once per instance, after InitializeComponent has built the
        /// form's controls.
        /// </summary>
        public frmGroups()
        {
            InitializeComponent();

            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
        }

        #endregion constructors and destructors

        #region private and protected functions

        #region protected functions

        #region events
        
        /// <summary>
        /// Texts are set only when input_WithSetTexts is true. The wait cursor and WaitStart begin
        /// here and stay active until frmGroups_Shown calls WaitStop after the grid has loaded.
        /// </summary>
        private void frmGroups_Load(object sender, System.EventArgs e)
        {
            try
            {
                if (input_WithSetTexts)
                {
                    SetTexts();
                }

                Cursor.Current = Cursors.WaitCursor;

                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace,"waiting"));

                SetLayout();
            }
            catch (Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }


        private void frmGroups_Shown(object sender, EventArgs e)
        {
            try
            {
                #region track event

                // frmGroups_FormClosing tests the same flag, so subscription and removal happen
                // under the same condition.
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    languages.foundation.clsLanguages.LanguageChanged +=new languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);

                    login.clsLogin.ContextSwitched += new users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
                #endregion

                // Without a parent the form keeps its own icon.
                if(input_Parent != null)
                {
                    Icon = input_Parent.Icon;
                }

                // Runs after the form is first displayed, while the wait indicator started in Load
                // is still showing.
                Load_ctlGridOnline_Groups();

                WaitStop();

                Cursor.Current = Cursors.Default;
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }

        private void frmGroups_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                #region delete eventhandles
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // Removing with a new delegate instance works because delegates compare equal
                    // when target and method match. Without this step the static events would keep
                    // calling a closed form.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);

                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
                #endregion

            }
            catch (Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }

        private void ctlButton_Left_Click(object sender, System.EventArgs e)
        {
            try
            {
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }

        private void ctlButton_Right_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Closing raises FormClosing, which removes the static event subscriptions.
                base.Close();
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }

        #endregion events

        #region eventhandler
        /// <summary>
        /// Raised through the static LanguageChanged event. It reapplies the texts under the same
        /// input_WithSetTexts condition as Load.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (input_WithSetTexts)
                {
                    this.SetTexts();
                }
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }

        }

        private void clsLogin_ContextSwitched()
        {
            try
            {

            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion eventhandler

        /// <summary>
        /// Hides the left button, so the Close button on the right is the only one left.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                ctlButton_Left.Visible = false;
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }

        /// <summary>
        /// Public so it can be called again from outside. Only the right button's caption is
        /// localized here, through the global.Close key.
        /// </summary>
        public void SetTexts()
        {
            try
            {
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }

        #endregion protected functions

        #region private functions

        #region load stuff
        /// <summary>
        /// Every input_ setting is assigned before Load so the grid has it while loading. SetLayout
        /// and the column style come after Load because they address columns of the loaded band.
        /// </summary>
        private void Load_ctlGridOnline_Groups()
        {
            try
            {
                // Uses the application-wide current_clsData, not the private_windows_clsUsers
                // field.
                ctlGridOnline_Groups.input_clsData = bradavel.data._Variables.current_clsData;

                ctlGridOnline_Groups.input_Database = bradavel.data._Variables.current_clsData.GetDatabase(data._Variables.static_Database);

                ctlGridOnline_Groups.input_Schema = data._Variables.static_Schema;
                ctlGridOnline_Groups.input_Table = data._Variables.static_table_Groups;

                ctlGridOnline_Groups.input_AllowAddNew = true;
                ctlGridOnline_Groups.input_AllowUpdate = true;
                ctlGridOnline_Groups.input_AllowDelete = true;
                ctlGridOnline_Groups.input_IDColumnHidden = true;

                ctlGridOnline_Groups.input_WithFilterRow = false;
                ctlGridOnline_Groups.input_WithFullRowSelect = false;

                ctlGridOnline_Groups.input_AutoCreatePrimaryKey = true;

                ctlGridOnline_Groups.Load();

                ctlGridOnline_Groups.SetLayout();

                // The key is the Description attribute with its brackets stripped. If the loaded
                // table has no such column, the indexer throws and the catch below shows the
                // error.
                ctlGridOnline_Groups.DisplayLayout.Bands[0].Columns[data._Variables.static_attribute_Description.Replace("[", "").Replace("]", "")].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.EditButton;

            }
            catch (System.Exception _Exception)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(_Exception, this);
            }
        }
        #endregion load stuff

        #endregion private functions

        #endregion private and protected functions

        #region windows form designer generated code

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

    #region Component Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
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
            this.ctlGridOnline_Groups = new bradavel.windows.controls.grids.ctlGridOnline();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Groups)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlGridOnline_Groups
            // 
            this.ctlGridOnline_Groups.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridOnline_Groups.DisplayLayout.Appearance = appearance1;
            this.ctlGridOnline_Groups.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridOnline_Groups.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Groups.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Groups.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridOnline_Groups.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridOnline_Groups.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Groups.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridOnline_Groups.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridOnline_Groups.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridOnline_Groups.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridOnline_Groups.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridOnline_Groups.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridOnline_Groups.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Groups.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridOnline_Groups.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridOnline_Groups.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridOnline_Groups.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Groups.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridOnline_Groups.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridOnline_Groups.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridOnline_Groups.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridOnline_Groups.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridOnline_Groups.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridOnline_Groups.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridOnline_Groups.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridOnline_Groups.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridOnline_Groups.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridOnline_Groups.Location = new System.Drawing.Point(3, 6);
            this.ctlGridOnline_Groups.Name = "ctlGridOnline_Groups";
            this.ctlGridOnline_Groups.Size = new System.Drawing.Size(278, 221);
            this.ctlGridOnline_Groups.TabIndex = 3;
            this.ctlGridOnline_Groups.Text = "ctlGridOnline1";
            // 
            // frmGroups
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 260);
            this.Controls.Add(this.ctlGridOnline_Groups);
            this.Name = "frmGroups";
            this.Text = "frmGroups";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmGroups_FormClosing);
            this.Load += new System.EventHandler(this.frmGroups_Load);
            this.Shown += new System.EventHandler(this.frmGroups_Shown);
            this.Controls.SetChildIndex(this.ctlGridOnline_Groups, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Groups)).EndInit();
            this.ResumeLayout(false);

        }

    #endregion Component Designer generated code

    private System.ComponentModel.IContainer components = null;
    
        /// <summary>
        /// Created in InitializeComponent and configured at runtime by Load_ctlGridOnline_Groups.
        /// </summary>
        private bradavel.windows.controls.grids.ctlGridOnline ctlGridOnline_Groups;
        #endregion windows form designer generated code

        #region private variables
        /// <summary>
        /// Field initializers run before the constructor body, so these objects exist before
        /// InitializeComponent; private_clsLanguages supplies the wait and Close texts.
        /// </summary>
        private languages.foundation.clsLanguages private_clsLanguages = new languages.foundation.clsLanguages();
        private layout.windows.clsLayout private_clsLayout = new layout.windows.clsLayout();
        /// <summary>
        /// Built from current_clsData as it stands when the form is constructed.
        /// </summary>
        private users.windows.clsUsers private_windows_clsUsers = new clsUsers(bradavel.data._Variables.current_clsData);

        #endregion private variables
    }
}
