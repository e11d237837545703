using System;
using System.Collections.Generic;
using System.Windows.Forms;
using briraRo.data.help;

namespace briraRo.windows.forms
{
    /// <summary>
    /// Shows the help entries of a question during an exam: each text, followed by the pictures
    /// and videos of that help, which open on a double-click like everywhere else.
    /// </summary>
    public partial class frmHelpShow : bradavel.windows.forms.foundation.frmStandard
    {
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        private string private_OriginalFormText = "";

        /// <summary>
        /// Set by the caller before showing the form; read in Shown.
        /// </summary>
        public List<clsHelp> input_clsHelps = new List<clsHelp>();

        public frmHelpShow()
        {
            this.InitializeComponent();

            this.ctlButton_Right.Click += new EventHandler(this.ctlButton_Right_Click);
        }

        private void frmHelpShow_Load(object sender, EventArgs e)
        {
            try
            {
                if (this.input_WithSetTexts) this.SetTexts();

                this.private_OriginalFormText = this.Text;

                Cursor.Current = Cursors.WaitCursor;
                base.WaitStart(this.private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                this.SetLayout();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmHelpShow_Shown(object sender, EventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
                }

                // The helps are laid out here rather than in Load so the dialog is already on
                // screen while the thumbnails are downloaded.
                this.Load_FlowLayoutPanel_Helps();

                base.WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmHelpShow_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged -= new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched -= new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                if (this.input_WithSetTexts) this.SetTexts();
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void clsLogin_ContextSwitched()
        {
            try
            {
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        protected void SetLayout()
        {
            try
            {
                // Nothing is edited here, so only the right button, Close, is offered.
                this.ctlButton_Left.Visible = false;
                this.ctlButton_Right.Visible = true;
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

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

        /// <summary>
        /// One text per help; a help marked as tip is introduced as such. Its pictures and videos
        /// follow it, each in the panel the other forms use for them.
        /// </summary>
        private void Load_FlowLayoutPanel_Helps()
        {
            try
            {
                this.FlowLayoutPanel_Helps.Controls.Clear();

                foreach (clsHelp _clsHelp in this.input_clsHelps)
                {
                    Label _Label = new Label();
                    _Label.AutoSize = false;
                    _Label.Width = this.FlowLayoutPanel_Helps.ClientSize.Width - 25;
                    _Label.Height = 50;
                    if (_clsHelp.IsTip)
                        _Label.Text = this.private_clsLanguages.GetText("frmHelpShow.Tip", briraRo.foundation._Variables.static_LanguageNamespace, "Tip") + ": " + _clsHelp.Help;
                    else
                        _Label.Text = _clsHelp.Help;
                    _Label.Tag = _clsHelp;
                    this.FlowLayoutPanel_Helps.Controls.Add(_Label);

                    if (_clsHelp.Pictures.Count != 0)
                    {
                        briraRo.windows.controls.ctlFlowLayoutPanel_Pictures _Pictures = new briraRo.windows.controls.ctlFlowLayoutPanel_Pictures();
                        _Pictures.Width = _Label.Width;
                        _Pictures.AutoSize = true;
                        this.FlowLayoutPanel_Helps.Controls.Add(_Pictures);
                        _Pictures.Load(_clsHelp, this);
                    }

                    if (_clsHelp.Videos.Count != 0)
                    {
                        briraRo.windows.controls.ctlFlowLayoutPanel_Videos _Videos = new briraRo.windows.controls.ctlFlowLayoutPanel_Videos();
                        _Videos.Width = _Label.Width;
                        _Videos.AutoSize = true;
                        this.FlowLayoutPanel_Helps.Controls.Add(_Videos);
                        _Videos.Load(_clsHelp, this);
                    }
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
    }
}
