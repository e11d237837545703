/*
 * Shows an error message and its details in a read-only dialog whose colours and fonts come from
 * layout settings, with a Close button and a clickable logo. Callers either set the input_ fields
 * or use the three-argument constructor before the form loads. Load copies the texts, picks a
 * logo, builds the settings key name, applies layout and texts, and at runtime restores size and
 * position through clsLayout.ResizeForm. Shown subscribes to the static LanguageChanged event and
 * FormClosing unsubscribes; when input_RegistryFormResize is true, FormClosing also saves the
 * geometry under the same key name. Each event handler, and SetLayout and SetTexts, reports
 * exceptions in a message box instead of rethrowing.
 */
namespace bradavel.windows.forms
{

  #region NameSpaces

  using System;
  using System.IO;
  using System.Diagnostics;
  using bradavel.windows.forms.foundation;
  using bradavel.foundation.settings;
  using bradavel.languages;
  using bradavel.languages.foundation;
  using bradavel.layout;
  using bradavel.layout.foundation;
  using bradavel.layout.windows;
  using bradavel.windows.convert;
  using bradavel.users;
  using bradavel.users.foundation;
  using bradavel.users.data;
  using bradavel.windows.controls.buttons;
  using bradavel.windows.controls.panels;
  using _Variables = bradavel.windows._Variables;

  #endregion

  /// <summary>
  /// Dialog form; the public input_ fields act as its parameters and must be set before Load runs,
  /// since Load reads most of them only once.
  /// </summary>
  public class frmError : System.Windows.Forms.Form
  {
    #region Inputs

    /// <summary>
    /// Passed by ref to ResizeForm, so that call may read or replace it; it stays null unless a
    /// caller or the constructor assigns it.
    /// </summary>
    public System.Windows.Forms.Form input_Parent = null;
    /// <summary>
    /// When true, FormClosing writes the geometry to settings, and the flag is also handed to
    /// ResizeForm.
    /// </summary>
    public bool input_RegistryFormResize = true;
    /// <summary>
    /// Copied into textBox_Message only in Load, so a later change has no effect on the shown text.
    /// </summary>
    public string input_Message = "";
    public string input_Details = "";
    public bool input_DoCenterForm = true;
    /// <summary>
    /// When false, pressing Escape leaves the dialog open.
    /// </summary>
    public bool input_WithESC = true;
    /// <summary>
    /// Only gates the refresh on LanguageChanged; Load calls SetTexts regardless of this flag.
    /// </summary>
    public bool input_WithSetTexts = true;
    #endregion

    #region Controls

    private System.Windows.Forms.PictureBox pictureBox_Logo;
    private ctlButton ctlButton_Close;
    private System.Windows.Forms.Panel panel_Message;
    private System.Windows.Forms.Panel panel_Details;
    private System.Windows.Forms.TextBox textBox_Message;
    private System.Windows.Forms.TextBox textBox_Details;
    private System.Windows.Forms.Panel ctlPanel_BottomLine;
    private ctlPanel ctlPanel_Bottom;
    #endregion

    #region ClassLevelDeclarations

    /// <summary>
    /// Settings key prefix, empty until Load sets it; FormClosing appends ".Top", ".Left" and so on
    /// to it.
    /// </summary>
    private string private_RegistryFormName = "";
    /// <summary>
    /// Shared by ResizeForm, which receives it by ref, and by FormClosing, which writes the
    /// geometry through it.
    /// </summary>
    private clsSettings private_clsSettings = new clsSettings();
    private clsLanguages private_clsLanguages = new clsLanguages();
    private clsLayout private_clsLayout = new clsLayout();
    #endregion

    #region References



    #endregion

    #region FormInitialization

    /// <summary>
    /// Parameterless constructor; the inputs keep their field defaults unless the caller assigns
    /// them before showing the form.
    /// </summary>
    public frmError()
    {
      this.InitializeComponent();
    }

    /// <summary>
    /// Stores the three arguments in the input fields; the others keep their defaults.
    /// </summary>
    public frmError(string _Message, string _Details, System.Windows.Forms.Form _Parent)
    {
      this.InitializeComponent();
      this.input_Parent = _Parent;
      this.input_Message = _Message;
      this.input_Details = _Details;
    }

    #endregion

    #region NonStandardEventProcedures

    /// <summary>
    /// Runs once before first display and needs the input fields already set; the layout step must
    /// come before ResizeForm so that restored sizes apply to the styled form.
    /// </summary>
    private void frmError_Load(object sender, EventArgs e)
    {
      try
      {
        this.textBox_Message.Text = this.input_Message;
        this.textBox_Message.ReadOnly = true;
        this.textBox_Details.Text = this.input_Details;
        this.textBox_Details.ReadOnly = true;

        // Lets the form's KeyPress handler see keys first, so Escape works even while a text box
        // has focus.
        this.KeyPreview = true;

        clsConvert private_clsConvert = new clsConvert();
        System.Drawing.Icon form_Icon = private_clsConvert.GetIconFromBitmap(bradavel.resources.images.common.bradavel_logo);
        this.Icon = form_Icon;

        // Looks for a logo file beside the executable, first with "jpg" then "png" appended
        // directly to the configured name, and falls back to the embedded image if neither exists.
        if (System.IO.File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "jpg") == true)
        {
          this.pictureBox_Logo.Image = System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "jpg");
        }
        else
        {
          if (System.IO.File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "png") == true)
          {
            this.pictureBox_Logo.Image = System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyLogoFilename + "png");
          }
          else
          {
            this.pictureBox_Logo.Image = bradavel.resources.images.common.bradavel_logowithtext_white;
          }
        }

        // Forms with and without an MDI parent get separate keys, e.g.
        // "bradavel.windows.forms.frmError" versus "bradavel.windows.forms.frmError.NoMdiParent",
        // so their saved geometries don't overwrite each other.
        if (this.MdiParent != null)
        {
          this.private_RegistryFormName = this.GetType().FullName;
        }
        else
        {
          this.private_RegistryFormName = this.GetType().FullName + ".NoMdiParent";
        }
        this.SetLayout();
        this.SetTexts();

        // Geometry restore is skipped when static_IsRuntime is false.
        if (_Variables.static_IsRuntime == true)
        {
          this.private_clsLayout.ResizeForm(this, this.private_RegistryFormName, input_RegistryFormResize, input_DoCenterForm, ref this.input_Parent, ref this.private_clsSettings);
        }
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    /// <summary>
    /// Subscription happens here rather than in Load and is undone in FormClosing, pairing one +=
    /// with one -= per showing.
    /// </summary>
    private void frmError_Shown(object sender, EventArgs e)
    {
      try
      {
        if (_Variables.static_IsRuntime == true)
        {
          clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
        }
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    /// <summary>
    /// Saves each value as a string setting, e.g. Top 120 becomes key "&lt;name&gt;.Top" with value
    /// "120", and records maximized state as "1" or "0".
    /// </summary>
    private void frmError_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
    {
      try
      {
        if (this.input_RegistryFormResize == true)
        {
          this.private_clsSettings.SetSetting("string", this.private_RegistryFormName + ".Top", this.Top.ToString());
          this.private_clsSettings.SetSetting("string", this.private_RegistryFormName + ".Left", this.Left.ToString());
          this.private_clsSettings.SetSetting("string", this.private_RegistryFormName + ".Height", this.Height.ToString());
          this.private_clsSettings.SetSetting("string", this.private_RegistryFormName + ".Width", this.Width.ToString());
          if (this.WindowState == System.Windows.Forms.FormWindowState.Maximized)
          {
            this.private_clsSettings.SetSetting("string", this.private_RegistryFormName + ".IsMaximized", "1");
          }
          else
          {
            this.private_clsSettings.SetSetting("string", this.private_RegistryFormName + ".IsMaximized", "0");
          }
        }

        // Detaches the logo image from the picture box before the form goes away.
        this.pictureBox_Logo.Image = null;

        if (_Variables.static_IsRuntime == true)
        {
          // A new delegate instance removes the earlier subscription because C# delegate removal
          // matches on target and method.
          clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
        }

      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    /// <summary>
    /// KeyChar 27 is the ASCII Escape character.
    /// </summary>
    private void frmError_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
    {
      try
      {
        if (e.KeyChar == 27 && this.input_WithESC == true)
        {
          // Setting DialogResult before Close makes ShowDialog return Cancel for Escape.
          this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
          this.Close();
        }
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    private void pictureBox_Logo_Click(object sender, EventArgs e)
    {
      try
      {
        // Opens the configured company URL through the shell; any failure is shown in the message
        // box below.
        Process.Start(bradavel.foundation._Variables.static_CompanyURL);
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    private void ctlButton_Close_Click(object sender, EventArgs e)
    {
      try
      {
        // Closes without setting DialogResult, so FormClosing still saves geometry and
        // unsubscribes.
        this.Close();
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    /// <summary>
    /// Invoked on every LanguageChanged while the form is subscribed, that is between Shown and
    /// FormClosing.
    /// </summary>
    private void clsLanguages_LanguageChanged()
    {
      try
      {
        if (this.input_WithSetTexts == true)
        {
          this.SetTexts();
        }
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    #endregion

    #region NonStandardProcedures

    /// <summary>
    /// Each GetLayout call passes a key, the control's current value as the default, and the layout
    /// namespace, and the returned object is cast to the property's type. Bottom panels and button
    /// are styled first, then the form, panels and text boxes; any exception aborts the remaining
    /// steps.
    /// </summary>
    public void SetLayout()
    {
      try
      {
        // Layouting
        this.private_clsLayout.SetFont(this, "frmError.ctlPanel_Bottom", _Variables.static_LayoutNamespace);
        this.ctlPanel_Bottom.BorderStyle = (System.Windows.Forms.BorderStyle)this.private_clsLayout.GetLayout("frmError.ctlPanel_Bottom.BorderStyle", this.ctlPanel_Bottom.BorderStyle, _Variables.static_LayoutNamespace);
        this.ctlPanel_Bottom.BackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.ctlPanel_Bottom.BackColor", this.ctlPanel_Bottom.BackColor, _Variables.static_LayoutNamespace);
        this.ctlPanel_Bottom.ForeColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.ctlPanel_Bottom.ForeColor", this.ctlPanel_Bottom.ForeColor, _Variables.static_LayoutNamespace);

        this.private_clsLayout.SetFont(this, "frmError.ctlPanel_BottomLine", _Variables.static_LayoutNamespace);
        this.ctlPanel_BottomLine.BorderStyle = (System.Windows.Forms.BorderStyle)this.private_clsLayout.GetLayout("frmError.ctlPanel_BottomLine.BorderStyle", this.ctlPanel_BottomLine.BorderStyle, _Variables.static_LayoutNamespace);
        this.ctlPanel_BottomLine.BackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.ctlPanel_BottomLine.BackColor", this.ctlPanel_BottomLine.BackColor, _Variables.static_LayoutNamespace);
        this.ctlPanel_BottomLine.ForeColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.ctlPanel_BottomLine.ForeColor", this.ctlPanel_BottomLine.ForeColor, _Variables.static_LayoutNamespace);

        // The button applies its own layout first, then the hover colour is overridden with the
        // form-specific key.
        this.ctlButton_Close.SetLayout();
        this.ctlButton_Close.FlatAppearance.MouseOverBackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.ctlButton_Close.FlatAppearance.MouseOverBackColor", this.ctlButton_Close.FlatAppearance.MouseOverBackColor, _Variables.static_LayoutNamespace);

        // Layouting
        this.private_clsLayout.SetFont(this, "frmError", _Variables.static_LayoutNamespace);
        this.BackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.BackColor", this.BackColor, _Variables.static_LayoutNamespace);
        this.ForeColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.ForeColor", this.ForeColor, _Variables.static_LayoutNamespace);

        this.panel_Message.BackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.panel_Message.BackColor", this.panel_Message.BackColor, _Variables.static_LayoutNamespace);

        this.panel_Details.BackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.panel_Details.BackColor", this.panel_Details.BackColor, _Variables.static_LayoutNamespace);

        this.textBox_Message.BackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.textBox_Message.BackColor", this.textBox_Message.BackColor, _Variables.static_LayoutNamespace);
        this.textBox_Message.ForeColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.textBox_Message.ForeColor", this.textBox_Message.ForeColor, _Variables.static_LayoutNamespace);
        // Border styles of both text boxes are forced to None rather than read from layout.
        this.textBox_Message.BorderStyle = System.Windows.Forms.BorderStyle.None;
        // Builds a new font from the current one with the style set to Bold only, replacing any
        // other style flags.
        this.textBox_Message.Font = new System.Drawing.Font(this.textBox_Message.Font, System.Drawing.FontStyle.Bold);
        this.textBox_Details.BackColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.textBox_Details.BackColor", this.textBox_Details.BackColor, _Variables.static_LayoutNamespace);
        this.textBox_Details.ForeColor = (System.Drawing.Color)this.private_clsLayout.GetLayout("frmError.textBox_Details.ForeColor", this.textBox_Details.ForeColor, _Variables.static_LayoutNamespace);
        this.textBox_Details.BorderStyle = System.Windows.Forms.BorderStyle.None;
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }

    public void SetTexts()
    {
      try
      {
        // Falls back to "Close" when the language store has no text for "global.Close".
        this.ctlButton_Close.Text = this.private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(ex.Message + System.Environment.NewLine + System.Environment.NewLine + ex.StackTrace, bradavel.foundation._Variables.static_Name);
      }
    }
    #endregion

    #region FormMainMenu



    #endregion

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      // Base disposal runs whether or not components is null.
      base.Dispose(disposing);
    }

    #region Generated Code by Windows Forms Designer

    /// Erforderliche Methode für die Designerunterstützung.
    /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
    private void InitializeComponent()
    {
      this.panel_Message = new System.Windows.Forms.Panel();
      this.textBox_Message = new System.Windows.Forms.TextBox();
      this.panel_Details = new System.Windows.Forms.Panel();
      this.textBox_Details = new System.Windows.Forms.TextBox();
      this.ctlPanel_Bottom = new bradavel.windows.controls.panels.ctlPanel();
      this.ctlButton_Close = new bradavel.windows.controls.buttons.ctlButton();
      this.pictureBox_Logo = new System.Windows.Forms.PictureBox();
      this.ctlPanel_BottomLine = new System.Windows.Forms.Panel();
      this.panel_Message.SuspendLayout();
      this.panel_Details.SuspendLayout();
      this.ctlPanel_Bottom.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Logo)).BeginInit();
      this.SuspendLayout();
      // 
      // panel_Message
      // 
      this.panel_Message.BackColor = System.Drawing.Color.DarkRed;
      this.panel_Message.Controls.Add(this.textBox_Message);
      this.panel_Message.Dock = System.Windows.Forms.DockStyle.Top;
      this.panel_Message.Location = new System.Drawing.Point(0, 0);
      this.panel_Message.Name = "panel_Message";
      this.panel_Message.Size = new System.Drawing.Size(421, 35);
      this.panel_Message.TabIndex = 4;
      // 
      // textBox_Message
      // 
      this.textBox_Message.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.textBox_Message.BackColor = System.Drawing.Color.DarkRed;
      this.textBox_Message.BorderStyle = System.Windows.Forms.BorderStyle.None;
      this.textBox_Message.ForeColor = System.Drawing.Color.White;
      this.textBox_Message.Location = new System.Drawing.Point(8, 3);
      this.textBox_Message.Multiline = true;
      this.textBox_Message.Name = "textBox_Message";
      this.textBox_Message.Size = new System.Drawing.Size(415, 28);
      this.textBox_Message.TabIndex = 0;
      // 
      // panel_Details
      // 
      this.panel_Details.BackColor = System.Drawing.Color.DarkRed;
      this.panel_Details.Controls.Add(this.textBox_Details);
      this.panel_Details.Dock = System.Windows.Forms.DockStyle.Fill;
      this.panel_Details.Location = new System.Drawing.Point(0, 35);
      this.panel_Details.Name = "panel_Details";
      this.panel_Details.Size = new System.Drawing.Size(421, 129);
      this.panel_Details.TabIndex = 5;
      // 
      // textBox_Details
      // 
      this.textBox_Details.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.textBox_Details.BackColor = System.Drawing.Color.LightGray;
      this.textBox_Details.BorderStyle = System.Windows.Forms.BorderStyle.None;
      this.textBox_Details.Location = new System.Drawing.Point(8, 2);
      this.textBox_Details.Multiline = true;
      this.textBox_Details.Name = "textBox_Details";
      this.textBox_Details.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
      this.textBox_Details.Size = new System.Drawing.Size(417, 125);
      this.textBox_Details.TabIndex = 0;
      // 
      // ctlPanel_Bottom
      // 
      this.ctlPanel_Bottom.BackColor = System.Drawing.Color.Black;
      this.ctlPanel_Bottom.BorderColor = System.Drawing.Color.Transparent;
      this.ctlPanel_Bottom.BorderWidth = 2;
      this.ctlPanel_Bottom.Controls.Add(this.ctlButton_Close);
      this.ctlPanel_Bottom.Controls.Add(this.pictureBox_Logo);
      this.ctlPanel_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.ctlPanel_Bottom.Location = new System.Drawing.Point(0, 164);
      this.ctlPanel_Bottom.Name = "ctlPanel_Bottom";
      this.ctlPanel_Bottom.Size = new System.Drawing.Size(421, 30);
      this.ctlPanel_Bottom.TabIndex = 3;
      // 
      // ctlButton_Close
      // 
      this.ctlButton_Close.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
      this.ctlButton_Close.Location = new System.Drawing.Point(318, 3);
      this.ctlButton_Close.Name = "ctlButton_Close";
      this.ctlButton_Close.Size = new System.Drawing.Size(100, 24);
      this.ctlButton_Close.TabIndex = 1;
      this.ctlButton_Close.Text = "Close";
      this.ctlButton_Close.UseVisualStyleBackColor = true;
      this.ctlButton_Close.Click += new System.EventHandler(this.ctlButton_Close_Click);
      // 
      // pictureBox_Logo
      // 
      this.pictureBox_Logo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
      this.pictureBox_Logo.Location = new System.Drawing.Point(3, 3);
      this.pictureBox_Logo.Name = "pictureBox_Logo";
      this.pictureBox_Logo.Size = new System.Drawing.Size(139, 24);
      this.pictureBox_Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
      this.pictureBox_Logo.TabIndex = 0;
      this.pictureBox_Logo.TabStop = false;
      this.pictureBox_Logo.Click += new System.EventHandler(this.pictureBox_Logo_Click);
      // 
      // ctlPanel_BottomLine
      // 
      this.ctlPanel_BottomLine.Dock = System.Windows.Forms.DockStyle.Bottom;
      this.ctlPanel_BottomLine.Location = new System.Drawing.Point(0, 163);
      this.ctlPanel_BottomLine.Name = "ctlPanel_BottomLine";
      this.ctlPanel_BottomLine.Size = new System.Drawing.Size(421, 1);
      this.ctlPanel_BottomLine.TabIndex = 6;
      // 
      // frmError
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(54)))), ((int)(((byte)(57)))), ((int)(((byte)(57)))));
      this.ClientSize = new System.Drawing.Size(421, 194);
      this.Controls.Add(this.ctlPanel_BottomLine);
      this.Controls.Add(this.panel_Details);
      this.Controls.Add(this.panel_Message);
      this.Controls.Add(this.ctlPanel_Bottom);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
      this.Name = "frmError";
      this.Text = "frmError";
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmError_FormClosing);
      this.Load += new System.EventHandler(this.frmError_Load);
      this.Shown += new System.EventHandler(this.frmError_Shown);
      this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.frmError_KeyPress);
      this.panel_Message.ResumeLayout(false);
      this.panel_Message.PerformLayout();
      this.panel_Details.ResumeLayout(false);
      this.panel_Details.PerformLayout();
      this.ctlPanel_Bottom.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Logo)).EndInit();
      this.ResumeLayout(false);

    }
    #endregion
    private System.ComponentModel.IContainer components = null;
  }
}
