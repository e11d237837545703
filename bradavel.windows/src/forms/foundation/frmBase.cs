/*
 * Base window that sets an icon, applies layout colours and font, fills texts and, at runtime,
 * restores placement through clsLayout during Load. After the form is shown, it listens to the
 * static language-change event and re-applies texts; it removes that listener while closing. When
 * input_RegistryFormResize is set at runtime, size, position and maximised state are written to
 * settings on each resize after showing and again on close. ESC cancels and closes the form. Every
 * handler catches its exceptions and reports them through clsMessaging.ShowError.
 */
using System;
using System.IO;
using System.Windows.Forms;
using bradavel.foundation.settings;
using bradavel.languages.foundation;
using bradavel.layout.windows;
using bradavel.windows.messaging;
using bradavel.windows.convert;
using bradavel.resources.images;
namespace bradavel.windows.forms.foundation
{
	public partial class frmBase : System.Windows.Forms.Form
	{

		#region "CONSTRUCTOR"
		/// <summary>
		/// Saved placement uses keys of the form RegistryFormName plus a suffix such as .Top. The
		/// name is the runtime type's full name, so each derived form class gets its own keys. When
		/// MdiParent is null at this point, .NoMdiParent is appended.
		/// </summary>
		public frmBase()
		{
			InitializeComponent();

            if (this.MdiParent != null)
            {
                private_RegistryFormName = this.GetType().FullName;
            }
            else
            {
                private_RegistryFormName = this.GetType().FullName + ".NoMdiParent";
            }
		}
		#endregion

		#region "WORLD"
		//Private / Friend variables
        private string private_RegistryFormName = "";
		/// <summary>
		/// Becomes true only at the end of Shown. Until then Resize writes nothing, so sizing done
		/// during Load, including by ResizeForm, is not saved back.
		/// </summary>
		private bool private_IsInitialized = false;
        /// <summary>
        /// Each form instance creates its own helpers. The settings object is passed by ref to
        /// ResizeForm and is also used for the saves in Resize and FormClosing.
        /// </summary>
        private clsSettings private_clsSettings = new clsSettings();
        private clsLanguages private_clsLanguages = new clsLanguages();
        private clsLayout private_clsLayout = new clsLayout();

		//Input paramaters for calling this form
		public Form input_Parent;			//The form that call this form
		/// <summary>
		/// Passed to ResizeForm on load; it also gates the placement saves in Resize and
		/// FormClosing, so false stops all writes.
		/// </summary>
		public bool input_RegistryFormResize = true;
		public string input_Message = "";		//Text to show as a message!
		public string input_Details = "";		//Text to show with details around the error
		/// <summary>
		/// Read only as an argument to ResizeForm.
		/// </summary>
		public bool input_DoCenterForm = false;
        /// <summary>
        /// Read only by the KeyPress handler; false makes ESC do nothing here.
        /// </summary>
        public bool input_WithESC = true;
        /// <summary>
        /// Affects only re-translation on a language change; the first SetTexts call in Load runs
        /// regardless.
        /// </summary>
        public bool input_WithSetTexts = true;

		//Property procedures
		public string RegistryFormName
		{
			get { return private_RegistryFormName; }
		}
		#endregion

		#region "FORM METHODS"
		#region "ON LOAD"
		/// <summary>
		/// Steps run in order: icon, layout, texts, then placement restore. They share one try
		/// block, so a failure in the icon step skips layout, texts and the resize.
		/// </summary>
		protected virtual void frmBase_Load(object sender, EventArgs e)
		{
			try
			{
                // The wait cursor stays until Shown sets it back to Default.
                Cursor.Current = Cursors.WaitCursor;

                // With KeyPreview on, the form's KeyPress sees keys before the focused child
                // control, which lets ESC work anywhere on the form.
                KeyPreview = true;

                // Icon loading and placement restore happen only at runtime, not while the form is
                // open in the designer.
                if (_Variables.static_IsRuntime)
                {
                    //Icon from images/...
                    if (File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyIconFilename + "jpg"))
                    {
                        // The extension is appended with no dot, so the configured filename must
                        // end in a dot, e.g. "icon." gives "icon.jpg". A jpg file wins over a png
                        // file, and the embedded logo is used when neither exists.
                        Icon = new clsConvert().GetIconFromBitmap((System.Drawing.Bitmap)System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyIconFilename + "jpg"));
                    }
                    else
                    {
                        if (File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyIconFilename + "png"))
                        {
                            Icon = new clsConvert().GetIconFromBitmap((System.Drawing.Bitmap)System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyIconFilename + "png"));
                        }
                        else
                        {
                            //Another picture has been defined in the project "bradavel.resources"
                            //Click on project - properties - resources - add resource button
                            Icon = new clsConvert().GetIconFromBitmap(bradavel.resources.images.common.logo_white);

                        }
                    }
                }

                // SetLayout and SetTexts are virtual, so an override in a derived class runs here
                // instead of the base version.
                SetLayout();

                SetTexts();

				//Resize
                if (_Variables.static_IsRuntime)
                {
                    // Runs while private_IsInitialized is still false, so any Resize events this
                    // causes are not written back to settings.
                    private_clsLayout.ResizeForm(this, private_RegistryFormName, input_RegistryFormResize, input_DoCenterForm, ref input_Parent, ref private_clsSettings);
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
		/// Subscribing here rather than in Load means language changes are handled only once the
		/// form is on screen.
		/// </summary>
		protected virtual void frmBase_Shown(object sender, EventArgs e)
		{
			try
			{
                if (_Variables.static_IsRuntime)
                {
                    // LanguageChanged is static and so would keep this form reachable; FormClosing
                    // removes the handler. Removing with a new delegate works because delegates
                    // compare by target and method.
                    clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                }
			}
			catch (Exception ex)
			{
                clsMessaging.ShowError(ex, this);
			}

			// Set outside the try so that resize saving starts even if the subscription failed;
			// this also ends the wait cursor set in Load.
			private_IsInitialized = true;
            Cursor.Current = Cursors.Default;
		}
		#endregion
        #region "ON ACTIVATED"
        /// <summary>
        /// Has no behaviour of its own; being virtual, it can be overridden by derived forms.
        /// </summary>
        protected virtual void frmBase_Activated(object sender, EventArgs e)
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
		/// Moving the form alone does not raise Resize, so the final position is saved here on
		/// close.
		/// </summary>
		protected virtual void frmBase_FormClosing(object sender, FormClosingEventArgs e)
		{
			try
            {
                if (input_RegistryFormResize && _Variables.static_IsRuntime)
                {
					//Remember the position of the form
                    private_clsSettings.SetSetting("string", private_RegistryFormName + ".Top", this.Top.ToString());
                    private_clsSettings.SetSetting("string", private_RegistryFormName + ".Left", this.Left.ToString());
                    private_clsSettings.SetSetting("string", private_RegistryFormName + ".Height", this.Height.ToString());
                    private_clsSettings.SetSetting("string", private_RegistryFormName + ".Width", this.Width.ToString());

                    // Stored as "1" or "0" alongside the four bounds.
                    if (this.WindowState == FormWindowState.Maximized)
					{
                        private_clsSettings.SetSetting("string", private_RegistryFormName + ".IsMaximized", "1");
					}
					else
					{
                        private_clsSettings.SetSetting("string", private_RegistryFormName + ".IsMaximized", "0");
					}
                }

                //REMOVE
                if (_Variables.static_IsRuntime)
                {
                    // Pairs with the subscription in Shown.
                    clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                }
			}
			catch (Exception ex)
			{
                clsMessaging.ShowError(ex, this);
			}
		}
		#endregion
		#region "ON RESIZE"
		protected virtual void frmBase_Resize(object sender, EventArgs e)
		{
			try
			{
				// Skips every resize before the form is first shown, including the one made by
				// ResizeForm in Load.
				if (private_IsInitialized)
				{
                    if (input_RegistryFormResize && _Variables.static_IsRuntime)
                    {
                        private_clsSettings.SetSetting("string", private_RegistryFormName + ".Top", this.Top.ToString());
                        private_clsSettings.SetSetting("string", private_RegistryFormName + ".Left", this.Left.ToString());
                        private_clsSettings.SetSetting("string", private_RegistryFormName + ".Height", this.Height.ToString());
                        private_clsSettings.SetSetting("string", private_RegistryFormName + ".Width", this.Width.ToString());

                        if (this.WindowState == FormWindowState.Maximized)
                        {
                            private_clsSettings.SetSetting("string", private_RegistryFormName + ".IsMaximized", "1");
                        }
                        else
                        {
                            private_clsSettings.SetSetting("string", private_RegistryFormName + ".IsMaximized", "0");
                        }
                    }
				}
			}
			catch (Exception ex)
			{
                clsMessaging.ShowError(ex, this);
			}
		}
		#endregion
		#region "ON KEY PRESS"
		protected virtual void frmBase_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			try
			{
                // KeyChar 27 is the ESC character. Because KeyPreview is on, this fires even when
                // a child control has focus.
                if (e.KeyChar == 27 & input_WithESC == true)
                {
                    //ESC
                    this.DialogResult = DialogResult.Cancel;
                    // DialogResult is set before Close, so a ShowDialog caller receives Cancel.
                    this.Close();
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
		/// Private, so derived classes cannot override it. It calls the virtual SetTexts only when
		/// input_WithSetTexts is true.
		/// </summary>
		private void clsLanguages_LanguageChanged()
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

		#region "PUBLIC METHODS"
		#region "SET LAYOUT IN GENERAL"
		protected virtual void SetLayout()
		{
			try
			{
                // Font, then back and fore colour, are read under "frmBase." keys in the static
                // layout namespace. The current colour is passed with each key, and the result is
                // cast to Color.
                private_clsLayout.SetFont(this, "frmBase", _Variables.static_LayoutNamespace);
                this.BackColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmBase.BackColor", this.BackColor, _Variables.static_LayoutNamespace);
                this.ForeColor = (System.Drawing.Color)private_clsLayout.GetLayout("frmBase.ForeColor", this.ForeColor, _Variables.static_LayoutNamespace);
			}
			catch (Exception ex)
			{
                clsMessaging.ShowError(ex, this);
			}
		}
		#endregion
		#region "SET TEXTS IN GENERAL"
		/// <summary>
		/// Empty in the base; derived forms supply their own text setting.
		/// </summary>
		protected virtual void SetTexts()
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
        #endregion
    }
}
