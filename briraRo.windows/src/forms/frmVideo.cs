using System;
using System.Windows.Forms;

namespace briraRo.windows.forms
{
    /// <summary>
    /// Shows a video of an exam, question, answer or help: its first frame as a still picture,
    /// and the left button plays the video from its address with the program the system has for
    /// it.
    /// </summary>
    public partial class frmVideo : bradavel.windows.forms.foundation.frmStandard
    {
        private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        private string private_OriginalFormText = "";

        /// <summary>
        /// Only "SHOW" is acted on; the comparisons are exact, as in frmPicture.
        /// </summary>
        public string input_ActionType = "SHOW";
        /// <summary>
        /// The owner column of the video, set by the callers like frmPicture's; showing does not
        /// need it.
        /// </summary>
        public string input_VideoFKAttribute = "";
        /// <summary>
        /// The complete address of the video (website setting plus the stored path).
        /// </summary>
        public string input_VideoURL = "";

        public frmVideo()
        {
            this.InitializeComponent();

            this.ctlButton_Left.Click += new EventHandler(this.ctlButton_Left_Click);
            this.ctlButton_Right.Click += new EventHandler(this.ctlButton_Right_Click);
        }

        private void frmVideo_Load(object sender, EventArgs e)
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

        private void frmVideo_Shown(object sender, EventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime)
                {
                    bradavel.languages.foundation.clsLanguages.LanguageChanged += new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(this.clsLanguages_LanguageChanged);
                    bradavel.users.windows.login.clsLogin.ContextSwitched += new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(this.clsLogin_ContextSwitched);
                }

                if (this.input_ActionType == "SHOW")
                {
                    // The still is taken from the video itself at its address, the way
                    // clsVideos makes the thumbnail of an uploaded video; the form stays busy
                    // until it has arrived.
                    this.pictureBox_Video.Image = new bradavel.misc.video.clsVideo().GetThumbnail(this.input_VideoURL);
                }

                base.WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex)
            {
                base.WaitStop();
                Cursor.Current = Cursors.Default;

                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.input_ActionType == "SHOW")
                {
                    // The address is handed to the system, which opens it in its video player or
                    // web browser; the dialog stays open.
                    System.Diagnostics.Process.Start(this.input_VideoURL);
                }
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }

        private void frmVideo_FormClosing(object sender, FormClosingEventArgs e)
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
                this.ctlButton_Left.Visible = true;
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
                this.ctlButton_Left.Text = this.private_clsLanguages.GetText("global.Play", bradavel.foundation._Variables.static_LanguageNamespace, "Play");
                this.ctlButton_Right.Text = this.private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (Exception ex)
            {
                bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
            }
        }
    }
}
