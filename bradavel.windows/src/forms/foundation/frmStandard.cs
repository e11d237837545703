/*
 * Builds on frmBase: a bottom bar with a logo and two buttons (OK on the left, Cancel on the
 * right), plus a marquee activity indicator along the top used as a wait display. The base
 * constructor runs first, so frmBase's Load, Shown, Activated and FormClosing handlers are
 * attached before this class's, and for each of these events frmBase's handler runs first. On load
 * this class chooses the logo image, lays out the panels, buttons and form, and translates the
 * button texts; after the form is shown it listens for language changes. WaitStart, SetWaitText
 * and WaitStop share return_WaitIsRunning and the saved caption. They expect a start, optional
 * text updates, then a stop.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win.UltraActivityIndicator;
using bradavel.languages.foundation;
using bradavel.layout.windows;
using bradavel.windows.controls.buttons;
using bradavel.windows.messaging;
using bradavel.foundation.settings;
using System.IO;
using bradavel.resources.images;
namespace bradavel.windows.forms.foundation
{
    public partial class frmStandard : frmBase
    {
        #region "CONSTRUCTOR"
        /// <summary>
        /// Runs after frmBase's constructor has already called the base InitializeComponent; this
        /// call builds the bottom bar, buttons, logo and indicator.
        /// </summary>
        public frmStandard()
        {
            InitializeComponent();
        }
        #endregion

        #region "WORLD"
        /// <summary>
        /// These are separate instances from frmBase's private helpers of the same names, which
        /// this class cannot see.
        /// </summary>
        clsLanguages private_clsLanguages = new clsLanguages();
        clsLayout private_clsLayout = new clsLayout();
        //
        string private_FormText = "";
        //
        public bool input_ActivityIndicatorBounceBack = false;
        /// <summary>
        /// Fill colour of the moving marquee; WaitStart blends it into the form's BackColor.
        /// </summary>
        public System.Drawing.Color input_ActivityIndicatorColor = System.Drawing.Color.Lime;
        /// <summary>
        /// Copied to the indicator's AnimationSpeed on each fresh WaitStart.
        /// </summary>
        public int input_ActivityIndicatorSpeed = 10;
        /// <summary>
        /// Width of the marquee marker; the indicator itself is 8 pixels high, docked to the top
        /// and hidden until WaitStart.
        /// </summary>
        public int input_ActivityIndicatorWidth = 400;
        //
        public bool return_WaitIsRunning = false;
        #endregion

        #region "FORM METHODS"
        #region "ON LOAD"
        /// <summary>
        /// Runs after frmBase_Load. Unlike the base icon step, the logo lookup is not limited to
        /// runtime. It uses the same jpg, then png, then embedded-resource order, with the
        /// extension appended without a dot.
        /// </summary>
        protected virtual void frmStandard_Load(object sender, EventArgs e)
        {
            try
            {
                if (File.Exists(bradavel.foundation._Variables.static_ExecutablePath+bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "jpg"))
                {
                    pictureBox_Logo.Image = System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath+bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "jpg");
                }
                else
                {
                    if (File.Exists(bradavel.foundation._Variables.static_ExecutablePath+bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "png"))
                    {
                        pictureBox_Logo.Image = System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath+bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "png");
                    }
                    else
                    {
                        pictureBox_Logo.Image = bradavel.resources.images.common.bradavel_logowithtext_white;
                    }
                }

                // This class declares SetLayout and SetTexts with new rather than override.
                // frmBase_Load has therefore already run the base versions, and these calls add
                // the bottom bar, button and form layout and the button texts.
                if (_Variables.static_IsRuntime)
                {
                    //Layout
                    SetLayout();

                    //Translate texts
                    SetTexts();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion
        #region "ON SHOWN"
        /// <summary>
        /// Adds this class's own handler next to the one frmBase_Shown subscribes, so a language
        /// change runs both.
        /// </summary>
        protected virtual void frmStandard_Shown(object sender, EventArgs e)
        {
            try
            {
                if (_Variables.static_IsRuntime)
                {
                    clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion
        #region "ON ACTIVATED"
        protected virtual void frmStandard_Activated(object sender, EventArgs e)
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
        #region "ON CLOSING"
        /// <summary>
        /// Pairs with the subscription in frmStandard_Shown; frmBase_FormClosing removes the base
        /// handler separately.
        /// </summary>
        protected virtual void frmStandard_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (_Variables.static_IsRuntime)
                {
                    clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion
        #endregion

        #region "LANGUAGES METHODS"
        /// <summary>
        /// Protected virtual, unlike the private base handler, so derived forms may override it. It
        /// reads the inherited input_WithSetTexts flag.
        /// </summary>
        protected virtual void clsLanguages_LanguageChanged()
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
        #endregion

        #region "PRIVATE METHODS"
        #region "SET LAYOUT IN GENERAL"
        /// <summary>
        /// Layout keys are prefixed "frmStandard." and read from the static layout namespace, with
        /// each current value passed alongside its key.
        /// </summary>
        protected new void SetLayout()
        {
            try
            {
                //ctlPanel_Bottom
                private_clsLayout.SetFont(this, "frmStandard.ctlPanel_Bottom", _Variables.static_LayoutNamespace);
                ctlPanel_Bottom.BorderStyle = (System.Windows.Forms.BorderStyle)private_clsLayout.GetLayout("frmStandard.ctlPanel_Bottom.BorderStyle", ctlPanel_Bottom.BorderStyle, _Variables.static_LayoutNamespace);
                ctlPanel_Bottom.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.ctlPanel_Bottom.BackColor", ctlPanel_Bottom.BackColor, _Variables.static_LayoutNamespace);
                ctlPanel_Bottom.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.ctlPanel_Bottom.ForeColor", ctlPanel_Bottom.ForeColor, _Variables.static_LayoutNamespace);

                //ctlPanel_BottomLine
                private_clsLayout.SetFont(this, "frmStandard.ctlPanel_BottomLine", _Variables.static_LayoutNamespace);
                ctlPanel_BottomLine.BorderStyle = (System.Windows.Forms.BorderStyle)private_clsLayout.GetLayout("frmStandard.ctlPanel_BottomLine.BorderStyle", ctlPanel_BottomLine.BorderStyle, _Variables.static_LayoutNamespace);
                ctlPanel_BottomLine.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.ctlPanel_BottomLine.BackColor", ctlPanel_BottomLine.BackColor, _Variables.static_LayoutNamespace);
                ctlPanel_BottomLine.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.ctlPanel_BottomLine.ForeColor", ctlPanel_BottomLine.ForeColor, _Variables.static_LayoutNamespace);

                //Layout buttons
                ctlButton_Right.SetLayout();
                // Each button first applies its own SetLayout; then only its mouse-over colour is
                // taken from the form's layout keys.
                ctlButton_Right.FlatAppearance.MouseOverBackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.ctlButton_Right.FlatAppearance.MouseOverBackColor", ctlButton_Right.FlatAppearance.MouseOverBackColor, _Variables.static_LayoutNamespace);
                //
                ctlButton_Left.SetLayout();
                ctlButton_Left.FlatAppearance.MouseOverBackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.ctlButton_Left.FlatAppearance.MouseOverBackColor", ctlButton_Left.FlatAppearance.MouseOverBackColor, _Variables.static_LayoutNamespace);

                //Set form layout
                private_clsLayout.SetFont(this, "frmStandard", _Variables.static_LayoutNamespace);
                // The form's own font and colours are applied last, after the bottom bar and
                // buttons.
                this.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.BackColor", this.BackColor, _Variables.static_LayoutNamespace);
                this.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmStandard.ForeColor", this.ForeColor, _Variables.static_LayoutNamespace);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion
        #region "SET TEXTS IN GENERAL"
        /// <summary>
        /// The right button gets the global.Cancel text and the left button gets global.OK,
        /// matching the designer. The English words are passed with each key.
        /// </summary>
        protected void SetTexts()
        {
            try
            {
                //Form
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
                ctlButton_Left.Text = private_clsLanguages.GetText("global.OK", bradavel.foundation._Variables.static_LanguageNamespace, "OK");
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion
        #endregion

        #region "PUBLIC METHODS"
        /// <summary>
        /// On the first call the caption is saved and replaced; while a wait is running, further
        /// calls only change the caption. Example: caption "Orders", WaitStart("Loading") saves
        /// "Orders" and shows "Loading"; WaitStart("Saving") shows "Saving" and keeps "Orders"
        /// saved; WaitStop shows "Orders" again.
        /// </summary>
        public void WaitStart(string _WaitText)
        {
            try
            {
                // Invoke runs the block on the form's UI thread and blocks the caller until it
                // finishes, so worker threads can call this method.
                this.Invoke((MethodInvoker)delegate
                {
                    // This flag prevents a second call from overwriting the saved caption with a
                    // wait text.
                    if (!return_WaitIsRunning)
                    {
                        return_WaitIsRunning = true;
                        Cursor.Current = Cursors.WaitCursor;

                        ultraActivityIndicator_Wait.Visible = true;
                        ultraActivityIndicator_Wait.AnimationEnabled = true;

                        // The background and border are set to the form's BackColor, so only the
                        // moving marquee is visible against the form.
                        ultraActivityIndicator_Wait.Appearance.BackColor = this.BackColor;
                        ultraActivityIndicator_Wait.Appearance.BackColor2 = this.BackColor;
                        ultraActivityIndicator_Wait.Appearance.BorderColor = this.BackColor;
                        ultraActivityIndicator_Wait.Appearance.BorderColor2 = this.BackColor;

                        ultraActivityIndicator_Wait.AnimationSpeed = input_ActivityIndicatorSpeed;
                        ultraActivityIndicator_Wait.MarqueeMarkerWidth = input_ActivityIndicatorWidth;

                        ultraActivityIndicator_Wait.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
                        ultraActivityIndicator_Wait.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;

                        // BounceBack moves the marker back and forth; Continuous runs it in one
                        // direction.
                        if (input_ActivityIndicatorBounceBack)
                        {
                            ultraActivityIndicator_Wait.MarqueeAnimationStyle = MarqueeAnimationStyle.BounceBack;
                        }
                        else
                        {
                            ultraActivityIndicator_Wait.MarqueeAnimationStyle = MarqueeAnimationStyle.Continuous;
                        }

                        // The fill blends from the input colour to the form's BackColor with a
                        // HorizontalBump gradient.
                        ultraActivityIndicator_Wait.MarqueeFillAppearance.BackColor = input_ActivityIndicatorColor;
                        ultraActivityIndicator_Wait.MarqueeFillAppearance.BackColor2 = this.BackColor;
                        ultraActivityIndicator_Wait.MarqueeFillAppearance.ForeColor = input_ActivityIndicatorColor;
                        ultraActivityIndicator_Wait.MarqueeFillAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.HorizontalBump;

                        // The saved caption is restored by WaitStop.
                        private_FormText = this.Text;
                        this.Text = _WaitText;
                    }
                    else
                    {
                        // The flag is already true here, so SetWaitText passes its check and only
                        // updates the caption.
                        SetWaitText(_WaitText);
                    }
                });
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        /// <summary>
        /// Hides and stops the indicator, restores the saved caption and clears the running flag,
        /// all on the UI thread.
        /// </summary>
        public void WaitStop()
        {
            try
            {
                this.Invoke((MethodInvoker)delegate
                {
                    ultraActivityIndicator_Wait.Visible = false;
                    ultraActivityIndicator_Wait.AnimationEnabled = false;
                    this.Text = private_FormText;
                    return_WaitIsRunning = false;
                });
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

            // Runs after the Invoke, on the calling thread.
            Cursor.Current = Cursors.Default;
        }
        /// <summary>
        /// Has no effect unless a wait is running; the caption change is marshalled to the UI
        /// thread.
        /// </summary>
        public void SetWaitText(string _WaitText)
        {
            try
            {
                if (return_WaitIsRunning == true)
                {
                    this.Invoke((MethodInvoker)delegate
                    {
                        this.Text = _WaitText;
                    });
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }
        #endregion
    }
}
