/*
 * Drives a two-pane window: a process tree on the left and, on the right, tabs holding a
 * parameters grid and a lists grid that both show whichever process is picked in the tree. Load
 * sets texts, layout and a wait indicator and hides both grids. Shown then restores the saved
 * splitter position, subscribes to the static language and data events, fills the tree and ends
 * the wait. Choosing a tree node passes its process to both grids, which reload and appear. Once
 * Shown has finished, each splitter move is written to settings, and FormClosing removes the
 * static handlers that Shown added.
 */
using System;
using System.Windows.Forms;

namespace bradavel.processing.windows.forms
{
    public partial class frmProcessing : bradavel.windows.forms.foundation.frmStandard
    {
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        /// <summary>
        /// Stays false until the end of Shown. SplitterMoved checks it so that moves caused by
        /// startup layout and by the restores are not saved as the user's choice.
        /// </summary>
        private bool private_IsInitialized = false;

        public frmProcessing()
        {
            // Must run before the wiring below, because it creates the controls whose events are
            // attached. The form's own Load, Shown and FormClosing handlers are attached inside
            // it.
            this.InitializeComponent();

            //Events
            this.ctlButton_Left.Click += new EventHandler(this.ctlButton_Left_Click);
            this.ctlButton_Right.Click += new EventHandler(this.ctlButton_Right_Click);
            this.splitContainer_Vertical.SplitterMoved += new SplitterEventHandler(this.splitContainer_Vertical_SplitterMoved);
            this.ctlTreeViewOnline_Process.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.ctlTreeViewOnline_Process_AfterSelect);
        }

        /// <summary>
        /// Runs before the form is first shown. Both grids are hidden here and appear only after a
        /// process is selected in the tree.
        /// </summary>
        private void frmProcessing_Load(object sender, EventArgs e)
        {
            try
            {
                //Text
                if (this.input_WithSetTexts)
                {
                    this.SetTexts();
                }

                //Cursor
                Cursor.Current = Cursors.WaitCursor;
                // Starts the wait display with the localized text. The matching WaitStop is in
                // Shown, after the tree has loaded.
                WaitStart(this.private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                //Icon
                this.Icon = bradavel.processing.foundation.Resources.bradavel_processing_icon;

                //Layout
                this.SetLayout();

                //Visibility
                this.ctlGridOnline_Parameters.Hide();
                this.ctlGridOnline_Lists.Hide();
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        private void frmProcessing_Shown(object sender, EventArgs e)
        {
            try
            {
                //Settings
                if (this.private_clsSettings.GetSetting("int", this.GetType().FullName + ".splitContainer_Vertical.SplitterDistance").ToString() != "")
                {
                    // This first restore reads the setting under the type "int". An empty result
                    // skips it, and a value that cannot be converted or applied is dropped by the
                    // empty catch.
                    try
                    {
                        this.splitContainer_Vertical.SplitterDistance = Convert.ToInt32(this.private_clsSettings.GetSetting("int", this.GetType().FullName + ".splitContainer_Vertical.SplitterDistance"));
                    }
                    catch (Exception)
                    {
                    }
                }

                //Handlers
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // Subscribed only at runtime. These are static events, so FormClosing removes
                    // the same two handlers to stop them reaching this form after it closes.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.data.clsData.DataChanged += new bradavel.data.clsData.clsData_DataChanged_EventHandler(this.clsData_DataChanged);
                }

                //Tree
                this.LoadTree();

                //Settings
                if (this.private_clsSettings.GetSetting("string", this.GetType().FullName + ".splitContainer_Vertical.SplitterDistance").ToString() != "")
                {
                    // This restore runs after the tree has loaded and before the form is marked
                    // initialized, so the move it causes is not written back. A stored value that
                    // is not a whole number or does not fit the container is ignored, and the
                    // splitter keeps its current position.
                    try
                    {
                        this.splitContainer_Vertical.SplitterDistance = Convert.ToInt32(this.private_clsSettings.GetSetting("string", this.GetType().FullName + ".splitContainer_Vertical.SplitterDistance").ToString());
                    }
                    catch (Exception)
                    {
                    }
                }

                WaitStop();
                Cursor.Current = Cursors.Default;

                // Set last so that SplitterMoved starts saving only after every startup step above
                // has run.
                this.private_IsInitialized = true;
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        private void frmProcessing_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                //Handlers
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    // Removing with a new delegate works because delegates compare equal when
                    // target and method match. This undoes the subscriptions made in Shown.
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.data.clsData.DataChanged -= new bradavel.data.clsData.clsData_DataChanged_EventHandler(this.clsData_DataChanged);
                }
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                // Closing raises FormClosing, which detaches the static handlers.
                this.Close();
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        /// <summary>
        /// Only the texts set by SetTexts are refreshed here. The tab captions set in SetLayout
        /// keep the language they were given at load.
        /// </summary>
        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (this.input_WithSetTexts)
                {
                    this.SetTexts();
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void clsData_DataChanged()
        {
            try
            {
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        private void splitContainer_Vertical_SplitterMoved(object sender, SplitterEventArgs e)
        {
            try
            {
                // Ignores moves made before Shown finishes, including those from docking and from
                // restoring the stored distance.
                if (!this.private_IsInitialized)
                {
                    return;
                }

                // Stored as text under the type "string" and a key built from the full type name,
                // such as
                // "bradavel.processing.windows.forms.frmProcessing.splitContainer_Vertical.SplitterDistance".
                this.private_clsSettings.SetSetting("string", this.GetType().FullName + ".splitContainer_Vertical.SplitterDistance", this.splitContainer_Vertical.SplitterDistance.ToString());
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        private void ctlTreeViewOnline_Process_AfterSelect(object sender, Infragistics.Win.UltraWinTree.SelectEventArgs e)
        {
            try
            {
                // When no process is behind the node, nothing changes: the grids keep their
                // previous process, or stay hidden if none was chosen yet.
                if (this.ctlTreeViewOnline_Process.return_clsProcess == null)
                {
                    return;
                }

                // The process is assigned before Load is called on each grid, and both grids
                // receive the same object.
                this.ctlGridOnline_Parameters.input_clsProcess = this.ctlTreeViewOnline_Process.return_clsProcess;
                this.ctlGridOnline_Parameters.Load();
                this.ctlGridOnline_Parameters.Show();

                this.ctlGridOnline_Lists.input_clsProcess = this.ctlTreeViewOnline_Process.return_clsProcess;
                this.ctlGridOnline_Lists.Load();
                this.ctlGridOnline_Lists.Show();
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        #region Functions

        protected void SetLayout()
        {
            try
            {
                this.ctlButton_Left.Visible = false;

                //ctlTabControl_Processing
                this.ctlTabControl_Processing.SetLayout();
                this.ctlTabControl_Processing.MinTabWidth = 200;
                // The keys "Parameters" and "Lists" must match the Key values given to the tabs in
                // InitializeComponent.
                this.ctlTabControl_Processing.Tabs["Parameters"].Text = this.private_clsLanguages.GetText("frmProcessing.ctlTabControl_Processing.Parameters.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, "Parameters");
                this.ctlTabControl_Processing.Tabs["Lists"].Text = this.private_clsLanguages.GetText("frmProcessing.ctlTabControl_Processing.Lists.Text", bradavel.processing.foundation._Variables.static_LanguageNamespace, "Lists");
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        /// <summary>
        /// Called from Load and on each language change, in both cases only when input_WithSetTexts
        /// is set.
        /// </summary>
        public void SetTexts()
        {
            try
            {
                this.ctlButton_Right.Text = this.private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void LoadTree()
        {
            try
            {
                // The parent is assigned before Load so the tree has it while loading. LoadTree is
                // called from Shown after the static handlers are attached.
                this.ctlTreeViewOnline_Process.input_Parent = this;

                this.ctlTreeViewOnline_Process.Load();
            }
            catch (Exception f)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(f, this);
            }
        }

        #endregion
    }
}
