/*
 * Shows a borderless, topmost login window that collects the connection type, server, database,
 * user name and password. It restores these values from stored settings when it loads and writes
 * them back when it closes. At runtime, Load runs SetLayout, SetTexts and ApplySettings in that
 * order and then sizes the form. Shown then decides which field gets focus and whether the
 * Advanced group is open. The OK button validates the connection and server, opens a status
 * overlay through SetStatus and calls the calling clsLogin's Login method. The Cancel button
 * closes the caller's target and ends the application context's message loop. When Connection and
 * Server are empty they show localized placeholder text, and every handler treats that placeholder
 * as an empty box.
 */
using System;
using System.IO;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using bradavel.foundation.security;
using bradavel.foundation.settings;
using bradavel.languages.foundation;
using bradavel.layout.windows;
using bradavel.windows.controls.buttons;
using bradavel.windows.controls.labels;
using bradavel.windows.controls.editors;
using bradavel.windows.controls.panels;
using bradavel.windows.forms.foundation;
using bradavel.windows.messaging;

using bradavel.data;
using bradavel.data.convert;
using bradavel.data.enums;

namespace bradavel.users.windows.login
{
/// <summary>
/// Every event handler catches its own exceptions and reports them with clsMessaging.ShowError
/// against this form. A failing step therefore leaves the form open instead of passing the
/// exception on.
/// </summary>
public class frmLogin : frmBase
    {
    /// <summary>
    /// Must hold a clsLogin. OK casts it to call Login, and Cancel casts it to reach
    /// private_Target. Any other type throws an InvalidCastException, which the handlers' catch
    /// blocks report.
    /// </summary>
    public object input_CallingInstance;

    private PictureBox pictureBox_Logo;
    private ctlButton ctlButton_Left;
    private ctlButton ctlButton_Right;
    private ctlPanel ctlPanel_Background;
    private ctlLabel ctlLabel_Version;
    private ctlLabel ctlLabel_Product;
    private UltraExpandableGroupBox ultraExpandableGroupBox_Advanced;
    private UltraExpandableGroupBoxPanel ultraExpandableGroupBoxPanel1;
    private ctlComboEditor ctlComboEditor_Server;
    private ctlComboEditor ctlComboEditor_Connection;
    private CheckBox checkBox_RememberPassword;
    private ctlLabel ctlLabel_ctlTextBox_Password;
    private ctlLabel ctlLabel_ctlTextBox_Username;
    private ctlLabel ctlLabel_ctlComboEditor_Database;
    private ctlTextBox ctlTextBox_Password;
    private ctlTextBox ctlTextBox_Username;
    private ctlComboEditor ctlComboEditor_Database;
    private ctlLabel ctlLabel_Company;
    private System.Windows.Forms.ToolTip ToolTip_Login;

    /// <summary>
    /// Shared by all handlers for localized text. Each GetText call passes a key, a language
    /// namespace and an English default as the third argument.
    /// </summary>
    public clsLanguages return_clsLanguages = new clsLanguages();
    public clsSettings return_clsSettings = new clsSettings();
    /// <summary>
    /// Outer form size with the Advanced group open. Collapsing the group subtracts 90 from the
    /// height, so 270 becomes 180, while the width stays 470.
    /// </summary>
    public int return_FormWidth = 470;
    public int return_FormHeight = 270;

    /// <summary>
    /// Reads layout values. Each GetLayout call passes the property's current value along with the
    /// key, and the result is cast back to the property's type.
    /// </summary>
    private clsLayout private_clsLayout = new clsLayout();
    /// <summary>
    /// Status overlay shown over the form during login. SetStatus replaces it with a new instance
    /// whenever the current one is not created, and CloseStatus closes it.
    /// </summary>
    private frmOpacityLabel private_frmOpacityLabel = new frmOpacityLabel();

    private System.ComponentModel.IContainer components = null;


    /// <summary>
    /// Sets the two frmBase input flags to false before InitializeComponent runs, then sets TopMost
    /// so the login stays above other windows.
    /// </summary>
    public frmLogin()
        {
        input_RegistryFormResize = false;
        input_DoCenterForm = false;
        InitializeComponent();
        this.TopMost = true;
        }


    //Main

    //Public properties
    public string Server
        {
        // These properties read and write the controls' text directly. Connection and Server
        // therefore return the placeholder text while it is shown, and assigning Connection raises
        // its TextChanged handler when the text changes.
        get { return ctlComboEditor_Server.Text; }
        set { ctlComboEditor_Server.Text = value; }
        }

    public string Connection
        {
        get { return ctlComboEditor_Connection.Text; }
        set { ctlComboEditor_Connection.Text = value; }
        }

    public string Database
        {
        get { return ctlComboEditor_Database.Text; }
        set { ctlComboEditor_Database.Text = value; }
        }

    public string Username
        {
        get { return ctlTextBox_Username.Text; }
        set { ctlTextBox_Username.Text = value; }
        }

    public string Password
        {
        get { return ctlTextBox_Password.Text; }
        set { ctlTextBox_Password.Text = value; }
        }

    public Boolean RememberPassword
        {
        // SaveSettings uses this checkbox to decide whether the password is stored encrypted or
        // blanked.
        get { return checkBox_RememberPassword.Checked; }
        set { checkBox_RememberPassword.Checked = value; }
        }


    //Handling Functions
    void frmLogin_Load(object sender, EventArgs e)
        {
        // Looks for the layout logo filename under the executable path, first with "jpg" and then
        // with "png" appended directly with no separator added. If neither file exists, the
        // built-in bradavel logo is used.
        try
            {
            //Background image
            if (File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.users.foundation._Variables.static_LayoutLoginLogoFilename + "jpg") == true)
                {
                pictureBox_Logo.Image = Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.users.foundation._Variables.static_LayoutLoginLogoFilename + "jpg");
                }
            else if (File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.users.foundation._Variables.static_LayoutLoginLogoFilename + "png") == true)
                {
                pictureBox_Logo.Image = Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.users.foundation._Variables.static_LayoutLoginLogoFilename + "png");
                }
            else { pictureBox_Logo.Image = bradavel.resources.images.common.bradavel_logo; }

            //Load items
            ctlLabel_Product.Text = bradavel.foundation._Variables.static_Product;
            // Refresh repaints the label straight away with the new product name.
            ctlLabel_Product.Refresh();

            ctlLabel_Company.Text = bradavel.foundation._Variables.static_Company;
            ctlLabel_Company.Refresh();

            // Only the connection list comes from code here. The server and database lists are
            // bound later in ApplySettings from stored lists.
            ctlComboEditor_Connection.DataSource = clsData.GetConnectionTypes;
            ctlComboEditor_Connection.DataBind();

            // Layout, texts and stored settings are applied only when static_IsRuntime is true.
            // Otherwise the form keeps its designer values.
            if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                //Layout
                SetLayout();

                //Texts
                SetTexts();

                //Apply Settings
                ApplySettings();
                }

            // The size is set last so it overrides the designer's 470x234 client area. The 470x270
            // used here is the outer size with Advanced expanded.
            this.Width = return_FormWidth;
            this.Height = return_FormHeight;
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// If a stored Username or Database was restored, focus goes to the password box and Advanced
    /// is opened so those fields are visible. Otherwise focus starts on Connection and Advanced
    /// stays closed. Both checks compare only with "", so any text counts as restored.
    /// </summary>
    void frmLogin_Shown(object sender, EventArgs e)
        {
        try
            {
            //Select
            if ((Username != "") || (Database != ""))
                {
                ctlTextBox_Password.Select();
                ultraExpandableGroupBox_Advanced.Expanded = true;
                }
            else
                {
                ctlComboEditor_Connection.Select();
                ultraExpandableGroupBox_Advanced.Expanded = false;
                }

            //Set accept/cancel button
            this.AcceptButton = ctlButton_Left;
            // With these set, Enter clicks OK and Escape clicks Cancel. They are assigned in
            // Shown, after the fields have been filled.
            this.CancelButton = ctlButton_Right;
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Settings are saved on every close, including Cancel, but only at runtime. The status overlay
    /// is closed afterwards in either case.
    /// </summary>
    void frmLogin_FormClosing(object sender, FormClosingEventArgs e)
        {
        try
            {
            if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                //Save settings
                SaveSettings();
                }

            //Close status form
            CloseStatus();
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// This runs before the state flips, so Expanded still holds the old state. If it is true the
    /// group is about to collapse and the height becomes return_FormHeight - 90 (270 - 90 = 180);
    /// otherwise the full 270 is restored. Width is reset to 470 both ways.
    /// </summary>
    void ultraExpandableGroupBox_Advanced_ExpandedStateChanging(object sender, System.ComponentModel.CancelEventArgs e)
        {
        try
            {
            if (ultraExpandableGroupBox_Advanced.Expanded == true)
                {
                this.Width = return_FormWidth;
                this.Height = return_FormHeight - 90;
                }
            else
                {
                this.Width = return_FormWidth;
                this.Height = return_FormHeight;
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Connection must be neither empty nor its placeholder. Server must be neither empty nor its
    /// placeholder unless clsConvert reports the connection type as FileSystem or INI. Each failure
    /// shows a message box titled with the product name and returns without calling Login.
    /// </summary>
    void ctlButton_Left_Click(object sender, EventArgs e)
        {
        try
            {
            //Validate
            if ((Connection == return_clsLanguages.GetText("frmLogin.Connection.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Connection--"))
            || (Connection == ""))
                {
                MessageBox.Show(return_clsLanguages.GetText("frmLogin.Connection.EmptyMessage", bradavel.users.foundation._Variables.static_LanguageNamespace, "Please enter Connection"), bradavel.foundation._Variables.static_Product);
                return;
                }

            if ((Server == return_clsLanguages.GetText("frmLogin.Server.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Server--"))
            || (Server == ""))
                {
                // GetConnectionType is evaluated twice on the same text. The server message
                // appears only when the type is neither FileSystem nor INI.
                if ((new clsConvert().GetConnectionType(Connection) != clsEnums.ConnectionTypes.FileSystem)
                && (new clsConvert().GetConnectionType(Connection) != clsEnums.ConnectionTypes.INI))
                    {
                    MessageBox.Show(return_clsLanguages.GetText("frmLogin.Server.EmptyMessage", bradavel.users.foundation._Variables.static_LanguageNamespace, "Please enter Server"), bradavel.foundation._Variables.static_Product);
                    return;
                    }
                }

            //Status
            SetStatus(return_clsLanguages.GetText("frmLogin.Status.InitializeLogin", bradavel.users.foundation._Variables.static_LanguageNamespace, "Initialize Login"), false, "");
            
            //Login
            bool result = ((clsLogin)input_CallingInstance).Login();

            // On a failed login only the overlay is closed, and the form stays open for another
            // attempt. On success nothing in this handler closes the form or the overlay.
            if (result == false)
                {
                CloseStatus();
                return;
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Closes the caller's private_Target when it is set and marks the dialog as cancelled. It then
    /// closes this form, which runs FormClosing and saves settings, and calls ExitThread on the
    /// shared application context to end its message loop.
    /// </summary>
    void ctlButton_Right_Click(object sender, EventArgs e)
        {
        try
            {
            if (((clsLogin)input_CallingInstance).private_Target != null) { ((clsLogin)input_CallingInstance).private_Target.Close(); }

            //Close
            this.DialogResult = DialogResult.Cancel;
            this.Close();
            bradavel.windows._Variables.static_ApplicationContext.ExitThread();
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Clicking the connection box removes the placeholder so the user starts from an empty box. An
    /// INI connection also empties Server, because OK does not require a server for INI.
    /// </summary>
    void ctlComboEditor_Connection_Click(object sender, EventArgs e)
        {
        try
            {
            //Clear default text
            if (Connection == return_clsLanguages.GetText("frmLogin.Connection.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Connection--"))
                {
                Connection = "";
                }


            //Clear server
            clsEnums.ConnectionTypes _ConnectionType;
            _ConnectionType = new clsConvert().GetConnectionType(Connection);

            if (_ConnectionType == clsEnums.ConnectionTypes.INI)
                {
                Server = "";
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Runs the same steps as the Click handler on every text change, so choosing an INI connection
    /// empties Server immediately. Setting Connection to "" here raises TextChanged again; that
    /// second pass finds "" and only repeats the INI check.
    /// </summary>
    void ctlComboEditor_Connection_TextChanged(object sender, EventArgs e)
        {
        try
            {
            //Clear default text
            if (Connection == return_clsLanguages.GetText("frmLogin.Connection.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Connection--"))
                {
                Connection = "";
                }


            //Clear server
            clsEnums.ConnectionTypes _ConnectionType;
            _ConnectionType = new clsConvert().GetConnectionType(Connection);

            if (_ConnectionType == clsEnums.ConnectionTypes.INI)
                {
                Server = "";
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Clearing the placeholder on click lets the user type a server name without deleting the hint
    /// first.
    /// </summary>
    void ctlComboEditor_Server_Click(object sender, EventArgs e)
        {
        try
            {
            //Clear default text
            if (Server == return_clsLanguages.GetText("frmLogin.Server.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Server--"))
                {
                Server = "";
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// When the user leaves an empty connection box, the placeholder is put back. The INI check
    /// then runs on the resulting text.
    /// </summary>
    void ctlComboEditor_Connection_Leave(object sender, EventArgs e)
        {
        try
            {
            //Add default text
            if (Connection == "")
                {
                Connection = return_clsLanguages.GetText("frmLogin.Connection.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Connection--");
                }


            //Clear server
            clsEnums.ConnectionTypes _ConnectionType;
            _ConnectionType = new clsConvert().GetConnectionType(Connection);

            if (_ConnectionType == clsEnums.ConnectionTypes.INI)
                {
                Server = "";
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Puts the server placeholder back when the box is left empty. This runs without looking at
    /// the connection type.
    /// </summary>
    void ctlComboEditor_Server_Leave(object sender, EventArgs e)
        {
        try
            {
            //Add default text
            if (Server == "")
                {
                Server = return_clsLanguages.GetText("frmLogin.Server.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Server--");
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// While the connection box is empty or shows its placeholder, it is painted with the layout's
    /// Default.Error back and fore colors, with the current colors passed as defaults. Any other
    /// text calls the control's own SetLayout to restore its normal look.
    /// </summary>
    void ctlComboEditor_Connection_ValueChanged(object sender, EventArgs e)
        {
        try
            {
            //Layout
            if ((Connection == return_clsLanguages.GetText("frmLogin.Connection.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Connection--") == true)
            || (Connection == ""))
                {
                ctlComboEditor_Connection.Appearance.BackColor = (Color)private_clsLayout.GetLayout("Default.Error.BackColor", ctlComboEditor_Connection.Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                ctlComboEditor_Connection.Appearance.ForeColor = (Color)private_clsLayout.GetLayout("Default.Error.ForeColor", ctlComboEditor_Connection.Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                }
            else
                {
                ctlComboEditor_Connection.SetLayout();
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// An empty or placeholder server is painted with the error colors only when the connection
    /// type is not INI. With INI, or with a real server name, the control's own SetLayout restores
    /// its normal look.
    /// </summary>
    void ctlComboEditor_Server_ValueChanged(object sender, EventArgs e)
        {
        try
            {
            //Layout
            if ((Server == return_clsLanguages.GetText("frmLogin.Server.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Server--") == true)
            || (Server == ""))
                {
                if (new clsConvert().GetConnectionType(Connection) == clsEnums.ConnectionTypes.INI)
                    {
                    this.ctlComboEditor_Server.SetLayout();
                    }
                else
                    {
                    ctlComboEditor_Server.Appearance.BackColor = (Color)private_clsLayout.GetLayout("Default.Error.BackColor", ctlComboEditor_Server.Appearance.BackColor, bradavel.windows._Variables.static_LayoutNamespace);
                    ctlComboEditor_Server.Appearance.ForeColor = (Color)private_clsLayout.GetLayout("Default.Error.ForeColor", ctlComboEditor_Server.Appearance.ForeColor, bradavel.windows._Variables.static_LayoutNamespace);
                    }
                }
            else
                {
                this.ctlComboEditor_Server.SetLayout();
                }
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    //Functions
    protected void SetLayout()
        {
        // First each custom control applies its own layout. Then form-specific values are read
        // under keys starting with "frmLogin." from the layout namespace, each with the current
        // property value passed as the default.
        try
            {
            //Controls
            this.ctlLabel_Product.SetLayout();
            this.ctlLabel_Version.SetLayout();
            this.ctlLabel_Company.SetLayout();
            this.ctlComboEditor_Connection.SetLayout();
            this.ctlComboEditor_Server.SetLayout();
            this.ctlComboEditor_Database.SetLayout();
            
            this.ctlLabel_ctlComboEditor_Database.SetLayout();
            this.ctlLabel_ctlTextBox_Username.SetLayout();
            this.ctlLabel_ctlTextBox_Password.SetLayout();
            this.ctlTextBox_Username.SetLayout();
            this.ctlTextBox_Password.SetLayout();
            
            this.ctlButton_Right.SetLayout();
            ctlButton_Right.FlatAppearance.MouseOverBackColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlButton_Right.FlatAppearance.MouseOverBackColor", ctlButton_Right.FlatAppearance.MouseOverBackColor, _Variables.static_LayoutNamespace);
            this.ctlButton_Left.SetLayout();
            ctlButton_Left.FlatAppearance.MouseOverBackColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlButton_Left.FlatAppearance.MouseOverBackColor", ctlButton_Left.FlatAppearance.MouseOverBackColor, _Variables.static_LayoutNamespace);

            // The background panel's border style, colors and width come from layout. SetStatus
            // later copies this panel's BackColor and BorderColor into the overlay, so these
            // values also color the status text.
            ctlPanel_Background.BorderStyle = (BorderStyle)private_clsLayout.GetLayout("frmLogin.ctlPanel_Background.BorderStyle", ctlPanel_Background.BorderStyle, _Variables.static_LayoutNamespace);
            ctlPanel_Background.BackColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlPanel_Background.BackColor", ctlPanel_Background.BackColor, _Variables.static_LayoutNamespace);
            ctlPanel_Background.ForeColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlPanel_Background.ForeColor", ctlPanel_Background.ForeColor, _Variables.static_LayoutNamespace);
            ctlPanel_Background.BorderColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlPanel_Background.BorderColor", ctlPanel_Background.BorderColor, _Variables.static_LayoutNamespace);
            ctlPanel_Background.BorderWidth = (int)private_clsLayout.GetLayout("frmLogin.ctlPanel_Background.BorderWidth", ctlPanel_Background.BorderWidth, _Variables.static_LayoutNamespace);

            // Each header label gets a freshly built Appearance: colors from layout, font through
            // SetFont by ref, and alignment fixed to left and middle. The whole object is then
            // assigned, replacing the label's previous appearance.
            Infragistics.Win.Appearance _AppearanceProduct = new Infragistics.Win.Appearance();
            _AppearanceProduct.BackColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Product.Appearance.BackColor", ctlLabel_Product.Appearance.BackColor, _Variables.static_LayoutNamespace);
            _AppearanceProduct.BackColor2 = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Product.Appearance.BackColor2", ctlLabel_Product.Appearance.BackColor2, _Variables.static_LayoutNamespace);
            _AppearanceProduct.ForeColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Product.Appearance.ForeColor", ctlLabel_Product.Appearance.ForeColor, _Variables.static_LayoutNamespace);
            _AppearanceProduct.BorderColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Product.Appearance.BorderColor", ctlLabel_Product.Appearance.BorderColor, _Variables.static_LayoutNamespace);
            _AppearanceProduct.BorderColor2 = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Product.Appearance.BorderColor2", ctlLabel_Product.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref _AppearanceProduct, "frmLogin.ctlLabel_Product.Appearance", _Variables.static_LayoutNamespace);
            _AppearanceProduct.TextHAlign = HAlign.Left;
            _AppearanceProduct.TextVAlign = VAlign.Middle;
            ctlLabel_Product.Appearance = _AppearanceProduct;

            Infragistics.Win.Appearance _AppearanceVersion = new Infragistics.Win.Appearance();
            _AppearanceVersion.BackColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Version.Appearance.BackColor", ctlLabel_Version.Appearance.BackColor, _Variables.static_LayoutNamespace);
            _AppearanceVersion.BackColor2 = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Version.Appearance.BackColor2", ctlLabel_Version.Appearance.BackColor2, _Variables.static_LayoutNamespace);
            _AppearanceVersion.ForeColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Version.Appearance.ForeColor", ctlLabel_Version.Appearance.ForeColor, _Variables.static_LayoutNamespace);
            _AppearanceVersion.BorderColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Version.Appearance.BorderColor", ctlLabel_Version.Appearance.BorderColor, _Variables.static_LayoutNamespace);
            _AppearanceVersion.BorderColor2 = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Version.Appearance.BorderColor2", ctlLabel_Version.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref _AppearanceVersion, "frmLogin.ctlLabel_Version.Appearance", _Variables.static_LayoutNamespace);
            _AppearanceVersion.TextHAlign = HAlign.Left;
            _AppearanceVersion.TextVAlign = VAlign.Middle;
            ctlLabel_Version.Appearance = _AppearanceVersion;

            Infragistics.Win.Appearance _AppearanceCompany = new Infragistics.Win.Appearance();
            _AppearanceCompany.BackColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Company.Appearance.BackColor", ctlLabel_Company.Appearance.BackColor, _Variables.static_LayoutNamespace);
            _AppearanceCompany.BackColor2 = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Company.Appearance.BackColor2", ctlLabel_Company.Appearance.BackColor2, _Variables.static_LayoutNamespace);
            _AppearanceCompany.ForeColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Company.Appearance.ForeColor", ctlLabel_Company.Appearance.ForeColor, _Variables.static_LayoutNamespace);
            _AppearanceCompany.BorderColor = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Company.Appearance.BorderColor", ctlLabel_Company.Appearance.BorderColor, _Variables.static_LayoutNamespace);
            _AppearanceCompany.BorderColor2 = (Color)private_clsLayout.GetLayout("frmLogin.ctlLabel_Company.Appearance.BorderColor2", ctlLabel_Company.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
            private_clsLayout.SetFont(ref _AppearanceCompany, "frmLogin.ctlLabel_Company.Appearance", _Variables.static_LayoutNamespace);
            _AppearanceCompany.TextHAlign = HAlign.Left;
            _AppearanceCompany.TextVAlign = VAlign.Middle;
            ctlLabel_Company.Appearance = _AppearanceCompany;

            
            // Colors for the Advanced group's frame, content area and header text, each defaulting
            // to its current value.
            ultraExpandableGroupBox_Advanced.Appearance.BackColor = (Color)private_clsLayout.GetLayout("frmLogin.ultraExpandableGroupBox_Advanced.Appearance.BackColor", ultraExpandableGroupBox_Advanced.Appearance.BackColor, _Variables.static_LayoutNamespace);
            ultraExpandableGroupBox_Advanced.Appearance.ForeColor = (Color)private_clsLayout.GetLayout("frmLogin.ultraExpandableGroupBox_Advanced.Appearance.ForeColor", ultraExpandableGroupBox_Advanced.Appearance.ForeColor, _Variables.static_LayoutNamespace);
            ultraExpandableGroupBox_Advanced.Appearance.BorderColor = (Color)private_clsLayout.GetLayout("frmLogin.ultraExpandableGroupBox_Advanced.Appearance.BorderColor", ultraExpandableGroupBox_Advanced.Appearance.BorderColor, _Variables.static_LayoutNamespace);
            ultraExpandableGroupBox_Advanced.ContentAreaAppearance.BackColor = (Color)private_clsLayout.GetLayout("frmLogin.ultraExpandableGroupBox_Advanced.ContentAreaAppearance.BackColor", ultraExpandableGroupBox_Advanced.ContentAreaAppearance.BackColor, _Variables.static_LayoutNamespace);
            ultraExpandableGroupBox_Advanced.ContentAreaAppearance.ForeColor = (Color)private_clsLayout.GetLayout("frmLogin.ultraExpandableGroupBox_Advanced.ContentAreaAppearance.ForeColor", ultraExpandableGroupBox_Advanced.ContentAreaAppearance.ForeColor, _Variables.static_LayoutNamespace);
            ultraExpandableGroupBox_Advanced.ContentAreaAppearance.BorderColor = (Color)private_clsLayout.GetLayout("frmLogin.ultraExpandableGroupBox_Advanced.ContentAreaAppearance.BorderColor", ultraExpandableGroupBox_Advanced.ContentAreaAppearance.BorderColor, _Variables.static_LayoutNamespace);
            ultraExpandableGroupBox_Advanced.HeaderAppearance.ForeColor = (Color)private_clsLayout.GetLayout("frmLogin.ultraExpandableGroupBox_Advanced.HeaderAppearance.ForeColor", ultraExpandableGroupBox_Advanced.HeaderAppearance.ForeColor, _Variables.static_LayoutNamespace);
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Replaces the designer captions, such as "Login" on the OK button or "Username:", with
    /// localized texts under "global." keys in the foundation language namespace.
    /// </summary>
    protected void SetTexts()
        {
        try
            {
            this.Text = return_clsLanguages.GetText("global.Login", bradavel.foundation._Variables.static_LanguageNamespace, "Login");


            //Buttons
            this.ctlButton_Right.Text = return_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
            this.ctlButton_Left.Text = return_clsLanguages.GetText("global.OK", bradavel.foundation._Variables.static_LanguageNamespace, "OK");


            //Version
            this.ctlLabel_Version.Text = return_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + ": " + bradavel.foundation._Variables.static_Version;
            // The version label becomes the localized "Version", a colon and a space, then
            // static_Version.
            this.ctlLabel_Version.Refresh();


            //Tooltip
            ToolTip_Login.SetToolTip(this.ctlComboEditor_Server, return_clsLanguages.GetText("global.Server", bradavel.foundation._Variables.static_LanguageNamespace, "Server"));
            ToolTip_Login.SetToolTip(this.ctlComboEditor_Connection, return_clsLanguages.GetText("global.Connection", bradavel.foundation._Variables.static_LanguageNamespace, "Connection"));
            // The OK button's tooltip joins the localized "Login To", a space and the product
            // name.
            ToolTip_Login.SetToolTip(this.ctlButton_Left, return_clsLanguages.GetText("global.LoginTo", bradavel.foundation._Variables.static_LanguageNamespace, "Login To")
            + " " + bradavel.foundation._Variables.static_Product);


            //Labels
            this.ctlLabel_ctlComboEditor_Database.Text = return_clsLanguages.GetText("global.Database", bradavel.foundation._Variables.static_LanguageNamespace, "Database");
            this.ctlLabel_ctlTextBox_Username.Text = return_clsLanguages.GetText("global.User", bradavel.foundation._Variables.static_LanguageNamespace, "User");
            this.ctlLabel_ctlTextBox_Password.Text = return_clsLanguages.GetText("global.Password", bradavel.foundation._Variables.static_LanguageNamespace, "Password");

            this.checkBox_RememberPassword.Text = return_clsLanguages.GetText("global.RememberPassword", bradavel.foundation._Variables.static_LanguageNamespace, "Remember Password");
            this.ultraExpandableGroupBox_Advanced.Text = return_clsLanguages.GetText("global.Advanced", bradavel.foundation._Variables.static_LanguageNamespace, "Advanced");
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Each value is read as a string from the static_RegKeySettings key and applied only when it
    /// is non-empty. Blank values leave the designer defaults, except Connection and Server, which
    /// fall back to their placeholders.
    /// </summary>
    protected void ApplySettings()
        {
        try
            {
            //Apply Settings
            if (return_clsSettings.GetSetting("string", "Login.Connection", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                Connection = return_clsSettings.GetSetting("string", "Login.Connection", bradavel.foundation._Variables.static_RegKeySettings).ToString();
                }
            else
                {
                Connection = return_clsLanguages.GetText("frmLogin.Connection.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Connection--");
                }


            if (return_clsSettings.GetSetting("string", "Login.Server", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                Server = return_clsSettings.GetSetting("string", "Login.Server", bradavel.foundation._Variables.static_RegKeySettings).ToString();
                }
            else
                {
                // With no stored server, an INI connection gets an empty server instead of the
                // placeholder, since OK needs no server for INI.
                if (new clsConvert().GetConnectionType(Connection) == clsEnums.ConnectionTypes.INI)
                    {
                    Server = "";
                    }
                else
                    {
                    Server = return_clsLanguages.GetText("frmLogin.Server.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Server--");
                    }
                }



            if (return_clsSettings.GetSetting("string", "Login.Database", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                Database = return_clsSettings.GetSetting("string", "Login.Database", bradavel.foundation._Variables.static_RegKeySettings).ToString();
                }

            if (return_clsSettings.GetSetting("string", "Login.Username", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                Username = return_clsSettings.GetSetting("string", "Login.Username", bradavel.foundation._Variables.static_RegKeySettings).ToString();
                }

            if (return_clsSettings.GetSetting("string", "Login.Password", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                // The stored password is decrypted with clsSecurity using static_GlobalPassword,
                // the same key SaveSettings encrypts with. SaveSettings writes "" when
                // RememberPassword is off, so in that case this branch is skipped.
                Password = new clsSecurity().DecryptString(return_clsSettings.GetSetting("string", "Login.Password", bradavel.foundation._Variables.static_RegKeySettings).ToString(), bradavel.foundation._Variables.static_GlobalPassword);
                }
            // Only the exact strings "True" and "False" change the checkbox; these are what
            // bool.ToString writes in SaveSettings. Any other stored text leaves the checkbox
            // unchanged.
            if (return_clsSettings.GetSetting("string", "Login.RememberPassword", bradavel.foundation._Variables.static_RegKeySettings).ToString() != "")
                {
                if (return_clsSettings.GetSetting("string", "Login.RememberPassword", bradavel.foundation._Variables.static_RegKeySettings).ToString() == "True")
                    { RememberPassword = true; }
                if (return_clsSettings.GetSetting("string", "Login.RememberPassword", bradavel.foundation._Variables.static_RegKeySettings).ToString() == "False")
                    { RememberPassword = false; }
                }



            //Server List
            List<string> _ServerList = return_clsSettings.GetSettingList("Login.ServerList");
            // Stored server names are sorted before they are bound as the combo's item list. The
            // database list below is handled the same way.
            _ServerList.Sort();

            ctlComboEditor_Server.DataSource = _ServerList;
            ctlComboEditor_Server.DataBind();



            //Database List
            List<string> _DatabaseList = return_clsSettings.GetSettingList("Login.DatabaseList");
            _DatabaseList.Sort();

            ctlComboEditor_Database.DataSource = _DatabaseList;
            ctlComboEditor_Database.DataBind();
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Connection and Server are stored only when they differ from their placeholders, so a
    /// placeholder is never saved as a value. An empty server, as with INI, is saved as "".
    /// Database and Username are always written, even when empty.
    /// </summary>
    protected void SaveSettings()
        {
        try
            {
            if (Connection != return_clsLanguages.GetText("frmLogin.Connection.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Connection--"))
                {
                return_clsSettings.SetSetting("string", "Login.Connection", Connection, bradavel.foundation._Variables.static_RegKeySettings);
                }

            if (Server != return_clsLanguages.GetText("frmLogin.Server.DefaultText", bradavel.users.foundation._Variables.static_LanguageNamespace, "--Server--"))
                {
                return_clsSettings.SetSetting("string", "Login.Server", Server, bradavel.foundation._Variables.static_RegKeySettings);
                }
            

            return_clsSettings.SetSetting("string", "Login.Database", Database, bradavel.foundation._Variables.static_RegKeySettings);

            return_clsSettings.SetSetting("string", "Login.Username", Username, bradavel.foundation._Variables.static_RegKeySettings);

            if (RememberPassword == true)
                {
                // The password is written encrypted only while RememberPassword is checked.
                // Otherwise it is overwritten with "", which removes any previously stored
                // password.
                return_clsSettings.SetSetting("string", "Login.Password", new clsSecurity().EncryptString(Password, bradavel.foundation._Variables.static_GlobalPassword), bradavel.foundation._Variables.static_RegKeySettings);
                }
            else
                {
                return_clsSettings.SetSetting("string", "Login.Password", "", bradavel.foundation._Variables.static_RegKeySettings);
                }
            
            // bool.ToString gives "True" or "False", the two values ApplySettings recognizes.
            return_clsSettings.SetSetting("string", "Login.RememberPassword", RememberPassword.ToString(), bradavel.foundation._Variables.static_RegKeySettings);

            // Passes the current server and database texts to SetSettingList under the list keys
            // that ApplySettings later reads with GetSettingList.
            return_clsSettings.SetSettingList("Login.ServerList", this.ctlComboEditor_Server.Text);

            return_clsSettings.SetSettingList("Login.DatabaseList", this.ctlComboEditor_Database.Text);
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Does its work in a delegate passed to Invoke, so every change to the overlay runs on this
    /// form's UI thread, and the caller waits until it finishes. With _IsOnlySuccessText false,
    /// _Text is added as a new top line. With it true and _SuccessSearch empty, " ... " and _Text
    /// are appended to the top line. With a search text, they are appended to each line equal to
    /// that text.
    /// </summary>
    public void SetStatus(string _Text, bool _IsOnlySuccessText, string _SuccessSearch)
        {
        MethodInvoker m = null;

        try
            {
            m = delegate
                {
                // A closed overlay reports Created as false, so after CloseStatus the next call
                // builds a fresh one. It is shown at zero size, then moved to the form's position
                // plus 3 and sized to the form minus 6, leaving a 3-pixel margin. Opacity 0.8 lets
                // the form show through.
                if (private_frmOpacityLabel.Created == false)
                    {
                    private_frmOpacityLabel = new frmOpacityLabel();

                    private_frmOpacityLabel.label_Text.BackColor = ctlPanel_Background.BackColor;
                    private_frmOpacityLabel.label_Text.ForeColor = ctlPanel_Background.BorderColor;
                    private_frmOpacityLabel.Opacity = 0.8;
                    private_frmOpacityLabel.label_Text.Refresh();

                    private_frmOpacityLabel.label_Text.Visible = true;
                    private_frmOpacityLabel.label_Text.Text = "";

                    private_frmOpacityLabel.Location = new Point(0, 0);
                    private_frmOpacityLabel.Size = new Size(0, 0);
                    private_frmOpacityLabel.Show();
                    private_frmOpacityLabel.Location = new Point(this.Location.X + 3, this.Location.Y + 3);
                    private_frmOpacityLabel.Size = new Size(this.Width - 6, this.Height - 6);
                    }

                //Add text
                String _String = "";
                if (_IsOnlySuccessText == false)
                    {
                    // New lines go on top, so the newest action is always the first line. Example:
                    // with "Initialize Login" shown, SetStatus("Connect", false, "") puts
                    // "Connect" above "Initialize Login".
                    private_frmOpacityLabel.label_Text.Text = _Text + Environment.NewLine + private_frmOpacityLabel.label_Text.Text;
                    private_frmOpacityLabel.label_Text.Refresh();
                    }
                else
                    {
                    if (_SuccessSearch == "")
                        {
                        _String = "";
                        bool _IsFirst = true;
                        // Rebuilds the text line by line. The split drops empty entries, and only
                        // the first, newest line gets the suffix. Example: "Connect", "Initialize
                        // Login" with _Text "OK" becomes "Connect ... OK", "Initialize Login". An
                        // empty label stays empty because the loop never runs.
                        foreach (string _Text_in in private_frmOpacityLabel.label_Text.Text.Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries))
                            {
                            //Get rid of last action only
                            if (_IsFirst == true)
                                {
                                _String = _Text_in + " ... " + _Text + Environment.NewLine;
                                }
                            else
                                {
                                _String = _String + _Text_in + Environment.NewLine;
                                }
                            _IsFirst = false;
                            }

                        private_frmOpacityLabel.label_Text.Text = _String;
                        private_frmOpacityLabel.label_Text.Refresh();
                        }
                    else
                        {
                        _String = "";
                        // Matches whole lines with ==, so a line that already carries a " ... "
                        // suffix no longer matches. Every matching line gets the suffix. Example:
                        // search "Connect" with _Text "done" turns the line "Connect" into
                        // "Connect ... done".
                        foreach (string _Text_in in private_frmOpacityLabel.label_Text.Text.Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries))
                            {
                            //Get rid of search item only
                            if (_Text_in == _SuccessSearch)
                                {
                                _String = _String + _Text_in + " ... " + _Text + Environment.NewLine;
                                }
                            else
                                {
                                _String = _String + _Text_in + Environment.NewLine;
                                }
                            }

                        private_frmOpacityLabel.label_Text.Text = _String;
                        private_frmOpacityLabel.label_Text.Refresh();
                        }
                    }
                };
            
            // Invoke needs this form's window handle to exist. If it does not, Invoke throws, and
            // the catch below reports the exception.
            this.Invoke(m);
            }
        catch (Exception ex)
            {
            clsMessaging.ShowError(ex, this);
            }
        }


    /// <summary>
    /// Closes the overlay without a try/catch. It is called from FormClosing and after a failed
    /// login.
    /// </summary>
    public void CloseStatus()
        {
        if (private_frmOpacityLabel != null)
            {
            private_frmOpacityLabel.Close();
            }
        }


    /// <summary>
    /// Disposes the designer's components container, which owns the tooltip, before the base form
    /// is disposed.
    /// </summary>
    protected override void Dispose(bool disposing)
        {
        if (disposing && (components != null))
            {
            components.Dispose();
            }
        base.Dispose(disposing);
        }


    /// <summary>
    /// Builds the designer layout: a borderless form with no control box and KeyPreview on, and a
    /// 470x234 client area filled by the background panel. The Advanced group holds the database,
    /// user, password and remember-password controls. Every handler above is wired up here, so a
    /// handler left out of this list never runs.
    /// </summary>
    private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            this.pictureBox_Logo = new System.Windows.Forms.PictureBox();
            this.ctlButton_Left = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_Right = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlPanel_Background = new bradavel.windows.controls.panels.ctlPanel();
            this.ctlLabel_Company = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlComboEditor_Server = new bradavel.windows.controls.editors.ctlComboEditor();
            this.ctlComboEditor_Connection = new bradavel.windows.controls.editors.ctlComboEditor();
            this.ultraExpandableGroupBox_Advanced = new Infragistics.Win.Misc.UltraExpandableGroupBox();
            this.ultraExpandableGroupBoxPanel1 = new Infragistics.Win.Misc.UltraExpandableGroupBoxPanel();
            this.checkBox_RememberPassword = new System.Windows.Forms.CheckBox();
            this.ctlLabel_ctlTextBox_Password = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_ctlTextBox_Username = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_ctlComboEditor_Database = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlTextBox_Password = new bradavel.windows.controls.editors.ctlTextBox();
            this.ctlTextBox_Username = new bradavel.windows.controls.editors.ctlTextBox();
            this.ctlComboEditor_Database = new bradavel.windows.controls.editors.ctlComboEditor();
            this.ctlLabel_Version = new bradavel.windows.controls.labels.ctlLabel();
            this.ctlLabel_Product = new bradavel.windows.controls.labels.ctlLabel();
            this.ToolTip_Login = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Logo)).BeginInit();
            this.ctlPanel_Background.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Server)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Connection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox_Advanced)).BeginInit();
            this.ultraExpandableGroupBox_Advanced.SuspendLayout();
            this.ultraExpandableGroupBoxPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Password)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Username)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Database)).BeginInit();
            this.SuspendLayout();
            // pictureBox_Logo
            this.pictureBox_Logo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.pictureBox_Logo.Location = new System.Drawing.Point(3, 205);
            this.pictureBox_Logo.Name = "pictureBox_Logo";
            this.pictureBox_Logo.Size = new System.Drawing.Size(148, 24);
            this.pictureBox_Logo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBox_Logo.TabIndex = 0;
            this.pictureBox_Logo.TabStop = false;
            // ctlButton_Left
            this.ctlButton_Left.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Left.Location = new System.Drawing.Point(261, 204);
            this.ctlButton_Left.Name = "ctlButton_Left";
            this.ctlButton_Left.Size = new System.Drawing.Size(100, 24);
            this.ctlButton_Left.TabIndex = 2;
            this.ctlButton_Left.Text = "Login";
            this.ctlButton_Left.UseVisualStyleBackColor = true;
            this.ctlButton_Left.Click += new System.EventHandler(this.ctlButton_Left_Click);
            // ctlButton_Right
            this.ctlButton_Right.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Right.Location = new System.Drawing.Point(364, 204);
            this.ctlButton_Right.Name = "ctlButton_Right";
            this.ctlButton_Right.Size = new System.Drawing.Size(100, 24);
            this.ctlButton_Right.TabIndex = 3;
            this.ctlButton_Right.Text = "Cancel";
            this.ctlButton_Right.UseVisualStyleBackColor = true;
            this.ctlButton_Right.Click += new System.EventHandler(this.ctlButton_Right_Click);
            // ctlPanel_Background
            this.ctlPanel_Background.BackColor = System.Drawing.Color.White;
            this.ctlPanel_Background.BorderColor = System.Drawing.Color.Black;
            this.ctlPanel_Background.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.ctlPanel_Background.BorderWidth = 1;
            this.ctlPanel_Background.Controls.Add(this.ctlLabel_Company);
            this.ctlPanel_Background.Controls.Add(this.ctlComboEditor_Server);
            this.ctlPanel_Background.Controls.Add(this.ctlComboEditor_Connection);
            this.ctlPanel_Background.Controls.Add(this.ultraExpandableGroupBox_Advanced);
            this.ctlPanel_Background.Controls.Add(this.ctlLabel_Version);
            this.ctlPanel_Background.Controls.Add(this.ctlLabel_Product);
            this.ctlPanel_Background.Controls.Add(this.ctlButton_Left);
            this.ctlPanel_Background.Controls.Add(this.ctlButton_Right);
            this.ctlPanel_Background.Controls.Add(this.pictureBox_Logo);
            this.ctlPanel_Background.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlPanel_Background.Location = new System.Drawing.Point(0, 0);
            this.ctlPanel_Background.Name = "ctlPanel_Background";
            this.ctlPanel_Background.Size = new System.Drawing.Size(470, 234);
            this.ctlPanel_Background.TabIndex = 3;
            // ctlLabel_Company
            this.ctlLabel_Company.AutoSize = true;
            this.ctlLabel_Company.Font = new System.Drawing.Font("Microsoft Sans Serif", 6F);
            this.ctlLabel_Company.Location = new System.Drawing.Point(28, 57);
            this.ctlLabel_Company.Name = "ctlLabel_Company";
            this.ctlLabel_Company.Size = new System.Drawing.Size(38, 11);
            this.ctlLabel_Company.TabIndex = 10;
            this.ctlLabel_Company.Text = "Company";
            // ctlComboEditor_Server
            this.ctlComboEditor_Server.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlComboEditor_Server.Location = new System.Drawing.Point(232, 57);
            this.ctlComboEditor_Server.Name = "ctlComboEditor_Server";
            this.ctlComboEditor_Server.Size = new System.Drawing.Size(227, 21);
            this.ctlComboEditor_Server.TabIndex = 1;
            this.ctlComboEditor_Server.ValueChanged += new System.EventHandler(this.ctlComboEditor_Server_ValueChanged);
            this.ctlComboEditor_Server.Click += new System.EventHandler(this.ctlComboEditor_Server_Click);
            this.ctlComboEditor_Server.Leave += new System.EventHandler(this.ctlComboEditor_Server_Leave);
            // ctlComboEditor_Connection
            this.ctlComboEditor_Connection.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlComboEditor_Connection.Location = new System.Drawing.Point(232, 30);
            this.ctlComboEditor_Connection.Name = "ctlComboEditor_Connection";
            this.ctlComboEditor_Connection.Size = new System.Drawing.Size(227, 21);
            this.ctlComboEditor_Connection.TabIndex = 0;
            this.ctlComboEditor_Connection.ValueChanged += new System.EventHandler(this.ctlComboEditor_Connection_ValueChanged);
            this.ctlComboEditor_Connection.Click += new System.EventHandler(this.ctlComboEditor_Connection_Click);
            this.ctlComboEditor_Connection.Leave += new System.EventHandler(this.ctlComboEditor_Connection_Leave);
            this.ctlComboEditor_Connection.TextChanged += new System.EventHandler(this.ctlComboEditor_Connection_TextChanged);
            // ultraExpandableGroupBox_Advanced
            this.ultraExpandableGroupBox_Advanced.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraExpandableGroupBox_Advanced.Controls.Add(this.ultraExpandableGroupBoxPanel1);
            this.ultraExpandableGroupBox_Advanced.ExpandedSize = new System.Drawing.Size(462, 126);
            this.ultraExpandableGroupBox_Advanced.Location = new System.Drawing.Point(3, 74);
            this.ultraExpandableGroupBox_Advanced.Name = "ultraExpandableGroupBox_Advanced";
            this.ultraExpandableGroupBox_Advanced.Size = new System.Drawing.Size(462, 126);
            this.ultraExpandableGroupBox_Advanced.TabIndex = 4;
            this.ultraExpandableGroupBox_Advanced.Text = "Advanced";
            this.ultraExpandableGroupBox_Advanced.ExpandedStateChanging += new System.ComponentModel.CancelEventHandler(this.ultraExpandableGroupBox_Advanced_ExpandedStateChanging);
            // ultraExpandableGroupBoxPanel1
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.checkBox_RememberPassword);
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.ctlLabel_ctlTextBox_Password);
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.ctlLabel_ctlTextBox_Username);
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.ctlLabel_ctlComboEditor_Database);
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.ctlTextBox_Password);
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.ctlTextBox_Username);
            this.ultraExpandableGroupBoxPanel1.Controls.Add(this.ctlComboEditor_Database);
            this.ultraExpandableGroupBoxPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ultraExpandableGroupBoxPanel1.Location = new System.Drawing.Point(3, 19);
            this.ultraExpandableGroupBoxPanel1.Name = "ultraExpandableGroupBoxPanel1";
            this.ultraExpandableGroupBoxPanel1.Size = new System.Drawing.Size(456, 104);
            this.ultraExpandableGroupBoxPanel1.TabIndex = 0;
            // checkBox_RememberPassword
            this.checkBox_RememberPassword.AutoSize = true;
            this.checkBox_RememberPassword.Location = new System.Drawing.Point(93, 85);
            this.checkBox_RememberPassword.Name = "checkBox_RememberPassword";
            this.checkBox_RememberPassword.Size = new System.Drawing.Size(126, 17);
            this.checkBox_RememberPassword.TabIndex = 3;
            this.checkBox_RememberPassword.Text = "Remember Password";
            this.checkBox_RememberPassword.UseVisualStyleBackColor = true;
            // ctlLabel_ctlTextBox_Password
            this.ctlLabel_ctlTextBox_Password.AutoSize = true;
            this.ctlLabel_ctlTextBox_Password.Location = new System.Drawing.Point(22, 62);
            this.ctlLabel_ctlTextBox_Password.Name = "ctlLabel_ctlTextBox_Password";
            this.ctlLabel_ctlTextBox_Password.Size = new System.Drawing.Size(57, 14);
            this.ctlLabel_ctlTextBox_Password.TabIndex = 5;
            this.ctlLabel_ctlTextBox_Password.Text = "Password:";
            // ctlLabel_ctlTextBox_Username
            this.ctlLabel_ctlTextBox_Username.AutoSize = true;
            this.ctlLabel_ctlTextBox_Username.Location = new System.Drawing.Point(22, 36);
            this.ctlLabel_ctlTextBox_Username.Name = "ctlLabel_ctlTextBox_Username";
            this.ctlLabel_ctlTextBox_Username.Size = new System.Drawing.Size(60, 14);
            this.ctlLabel_ctlTextBox_Username.TabIndex = 4;
            this.ctlLabel_ctlTextBox_Username.Text = "Username:";
            // ctlLabel_ctlComboEditor_Database
            this.ctlLabel_ctlComboEditor_Database.AutoSize = true;
            this.ctlLabel_ctlComboEditor_Database.Location = new System.Drawing.Point(22, 9);
            this.ctlLabel_ctlComboEditor_Database.Name = "ctlLabel_ctlComboEditor_Database";
            this.ctlLabel_ctlComboEditor_Database.Size = new System.Drawing.Size(56, 14);
            this.ctlLabel_ctlComboEditor_Database.TabIndex = 3;
            this.ctlLabel_ctlComboEditor_Database.Text = "Database:";
            // ctlTextBox_Password
            this.ctlTextBox_Password.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_Password.Location = new System.Drawing.Point(93, 58);
            this.ctlTextBox_Password.Name = "ctlTextBox_Password";
            this.ctlTextBox_Password.PasswordChar = '*';
            this.ctlTextBox_Password.Size = new System.Drawing.Size(360, 21);
            this.ctlTextBox_Password.TabIndex = 2;
            // ctlTextBox_Username
            this.ctlTextBox_Username.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_Username.Location = new System.Drawing.Point(93, 32);
            this.ctlTextBox_Username.Name = "ctlTextBox_Username";
            this.ctlTextBox_Username.Size = new System.Drawing.Size(360, 21);
            this.ctlTextBox_Username.TabIndex = 1;
            // ctlComboEditor_Database
            this.ctlComboEditor_Database.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlComboEditor_Database.Location = new System.Drawing.Point(93, 5);
            this.ctlComboEditor_Database.Name = "ctlComboEditor_Database";
            this.ctlComboEditor_Database.Size = new System.Drawing.Size(360, 21);
            this.ctlComboEditor_Database.TabIndex = 0;
            // ctlLabel_Version
            this.ctlLabel_Version.AutoSize = true;
            this.ctlLabel_Version.Font = new System.Drawing.Font("Microsoft Sans Serif", 6F);
            this.ctlLabel_Version.Location = new System.Drawing.Point(28, 45);
            this.ctlLabel_Version.Name = "ctlLabel_Version";
            this.ctlLabel_Version.Size = new System.Drawing.Size(31, 11);
            this.ctlLabel_Version.TabIndex = 4;
            this.ctlLabel_Version.Text = "Version";
            // ctlLabel_Product
            this.ctlLabel_Product.AutoSize = true;
            this.ctlLabel_Product.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold);
            this.ctlLabel_Product.Location = new System.Drawing.Point(6, 11);
            this.ctlLabel_Product.Name = "ctlLabel_Product";
            this.ctlLabel_Product.Size = new System.Drawing.Size(76, 24);
            this.ctlLabel_Product.TabIndex = 3;
            this.ctlLabel_Product.Text = "Product";
            // frmLogin
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(470, 234);
            this.ControlBox = false;
            this.Controls.Add(this.ctlPanel_Background);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.KeyPreview = true;
            this.Name = "frmLogin";
            this.Text = "frmLogin";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmLogin_FormClosing);
            this.Load += new System.EventHandler(this.frmLogin_Load);
            this.Shown += new System.EventHandler(this.frmLogin_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Logo)).EndInit();
            this.ctlPanel_Background.ResumeLayout(false);
            this.ctlPanel_Background.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Server)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Connection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraExpandableGroupBox_Advanced)).EndInit();
            this.ultraExpandableGroupBox_Advanced.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel1.ResumeLayout(false);
            this.ultraExpandableGroupBoxPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Password)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Username)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlComboEditor_Database)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
