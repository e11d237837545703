/*
 * A dialog that adds or shows a single picture, with its behaviour chosen by input_ActionType.
 * Callers set the input_ fields before showing the form, because Load, Shown and the button
 * handlers all read them. In ADD mode, Shown opens the file dialog at once, and the left button
 * hands CreatePicture to clsThreading. CreatePicture stores the bitmap through clsPictures and
 * closes the form with OK by posting back to the UI thread. In SHOW mode the picture is downloaded
 * from input_PictureURL, the browse and left buttons are hidden, and the left button's handler
 * would close with OK. The right button always cancels, and language changes re-apply the button
 * texts.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

// clsData
using briraRo.foundation;
using bradavel.foundation;

// Database
using briraRo.data;

// Settingstable
using bradavel.data.settingstable;

// clsUsersTable

// clsTransactionRunner

// clsPictures
using briraRo.data.picture;

// clsThreading
using bradavel.foundation.threading;

// clsLanguages
using bradavel.languages.foundation;

// clsSettings
using bradavel.foundation.settings;

// clsLogin
using bradavel.users.windows.login;

// clsMessaging
using bradavel.windows.messaging;

// clsLayout
using bradavel.layout.windows;

// clsButton
using bradavel.windows.controls.buttons;

// clsCheckbox

// clsLabel
using bradavel.windows.controls.labels;

// clsMenuButton

// clsPictureBox

// clsSpinner

// clsTree

// clsTable

// clsTextbox

// clsContainer

// clsProgress



namespace briraRo.windows
{
    namespace forms
    {
        public partial class frmPicture : bradavel.windows.forms.foundation.frmStandard
        {
            #region Attributes
            clsLanguages private_clsLanguages = new clsLanguages();
            clsSettings private_clsSettings = new clsSettings();
            clsLayout private_clsLayout = new clsLayout();
            string private_OriginalFormText = "";

            /// <summary>
            /// Address of the image that Shown downloads in SHOW mode; no other mode reads it.
            /// </summary>
            public string input_PictureURL;    // input parameter
            /// <summary>
            /// The mode is compared as an exact, case-sensitive string against ADD, UPDATE and
            /// SHOW. Any other value gets the Close text from SetTexts and the visible left button
            /// from SetLayout, but Shown and the left button then do nothing mode-specific.
            /// </summary>
            public string input_ActionType = "ADD";    // input parameter
            /// <summary>
            /// This value and input_ParentID are passed unchanged to clsPictures.Create, together
            /// with the picture and the chosen file name.
            /// </summary>
            public string input_PictureFKAttribute = "";    // input parameter
            public int input_ParentID = 0;  // input parameter

            /// <summary>
            /// Full path of the last file picked in the browse dialog. It stays empty until a pick
            /// succeeds and is passed as the file name to Create.
            /// </summary>
            private string private_CurrentFileName = "";

            /// <summary>
            /// Built from the shared data globals and read only for the DefaultPictureFormat
            /// setting that shapes the file filter.
            /// </summary>
            clsSettingsTable private_clsSettingsTable = new clsSettingsTable(briraRo.foundation._Variables.static_clsData, briraRo.data._Variables.static_Database, briraRo.data._Variables.static_schema_sys, briraRo.data._Variables.static_table_Settings, true);
            #endregion

            #region Constructor
            public frmPicture()
            {
                InitializeComponent();

                // The left button acts as the create or confirm button, while the right button
                // always cancels; both are wired here after InitializeComponent has run.
                ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
                ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            }
            #endregion

            /// <summary>
            /// Texts are applied before the title is captured, so private_OriginalFormText holds
            /// the translated caption. The wait display started here is stopped in Shown on both
            /// its success and error paths, so Shown must follow Load.
            /// </summary>
            private void frmPicture_Load(object sender, EventArgs e)
            {
                try
                {
                    if (input_WithSetTexts)
                    {
                        SetTexts();
                    }

                    private_OriginalFormText = Text;
                    Cursor.Current = Cursors.WaitCursor;
                    WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                    #region Layout

                    SetLayout();

                    #endregion
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }

            private void frmPicture_Shown(object sender, EventArgs e)
            {
                try
                {
                    // The static language and login events are only hooked at runtime, not in the
                    // designer; FormClosing unhooks them again.
                    if (bradavel.windows._Variables.static_IsRuntime == true)
                    {
                        clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                        clsLogin.ContextSwitched += new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                    }

                    if (input_ActionType == "UPDATE")
                    {
                    }

                    if (input_ActionType == "SHOW")
                    {
                        // The whole image is downloaded synchronously into memory and decoded into
                        // a Bitmap. Docking with Fill then lets the picture take the form's client
                        // area instead of the designer's fixed position.
                        pictureBox_Picture.Image = new Bitmap(new MemoryStream(new System.Net.WebClient().DownloadData(input_PictureURL)));

                        pictureBox_Picture.Dock = DockStyle.Fill;
                    }

                    if (input_ActionType == "ADD")
                    {
                        // The browse handler is called directly with null arguments, which it
                        // never reads. If the user cancels the dialog, the image stays null and
                        // the left button does nothing until a file is picked.
                        ctlButton_Browse_Click(null, null);
                    }

                    WaitStop();
                    Cursor.Current = Cursors.Default;
                }
                catch (Exception except)
                {
                    WaitStop();
                    Cursor.Current = Cursors.Default;

                    clsMessaging.ShowError(except, this);
                }
            }

            /// <summary>
            /// Removing a newly created delegate works because delegate equality compares target
            /// and method. The static events therefore stop calling into this form once it closes.
            /// </summary>
            private void frmPicture_FormClosing(object sender, FormClosingEventArgs e)
            {
                try
                {
                    if (bradavel.windows._Variables.static_IsRuntime == true)
                    {
                        clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                        clsLogin.ContextSwitched -= new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                    }
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }

            private void ctlButton_Left_Click(object sender, EventArgs e)
            {
                try
                {
                    // In ADD mode a click with no picture loaded is ignored.
                    if (input_ActionType == "ADD")
                    {
                        if (pictureBox_Picture.Image != null)
                        {
                            Cursor.Current = Cursors.WaitCursor;
                            WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting") + ", " + private_clsLanguages.GetText("global.saveing", bradavel.foundation._Variables.static_LanguageNamespace, "saveing") + " ...");

                            // Both buttons are disabled so a second click cannot start another
                            // save while CreatePicture runs. The form closes on success, and
                            // CreatePicture's error path re-enables them.
                            ctlButton_Browse.Enabled = false;
                            ctlButton_Left.Enabled = false;

                            // CreatePicture is handed to clsThreading and reaches the form again
                            // only through BeginInvoke.
                            new clsThreading(false, 0, new clsThreading.input_DelegateVoid(CreatePicture));
                        }
                    }

                    if (input_ActionType == "UPDATE")
                    {
                        DialogResult = DialogResult.OK;
                        Close();
                    }

                    if (input_ActionType == "SHOW")
                    {
                        DialogResult = DialogResult.OK;
                        Close();
                    }
                }
                catch (Exception except)
                {
                    // The wait display, cursor and buttons are restored here because the exception
                    // may come after they were changed above.
                    WaitStop();
                    Cursor.Current = Cursors.Default;

                    ctlButton_Browse.Enabled = true;
                    ctlButton_Left.Enabled = true;

                    clsMessaging.ShowError(except, this);
                }
            }

            private void ctlButton_Right_Click(object sender, EventArgs e)
            {
                try
                {
                    // Cancel is returned whatever the mode, so callers can tell an abort apart
                    // from the OK set by the left button or CreatePicture.
                    DialogResult = System.Windows.Forms.DialogResult.Cancel;
                    Close();
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }

            /// <summary>
            /// Uses the same input_WithSetTexts gate as Load, so a form that skipped translation at
            /// load time keeps its texts when the language changes.
            /// </summary>
            protected void clsLanguages_LanguageChanged()
            {
                try
                {
                    if (input_WithSetTexts)
                    {
                        SetTexts();
                    }
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }

            private void clsLogin_ContextSwitched()
            {
                try
                {
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }

            /// <summary>
            /// The title, filter and start folder are prepared first, and all state changes happen
            /// only after the user confirms. Cancelling therefore keeps the previous image, label
            /// and file name.
            /// </summary>
            private void ctlButton_Browse_Click(object sender, EventArgs e)
            {
                try
                {
                    OpenFileDialog openFileDialog = new OpenFileDialog();

                    openFileDialog.Title = private_clsLanguages.GetText("ToolStripMenuItem_ExamAddPicture.Text", briraRo.foundation._Variables.static_LanguageNamespace, "Add picture");

                    // The filter shows a single extension taken from the settings table. For
                    // example, a DefaultPictureFormat of png with the translated word Picture
                    // gives "Picture (.png)|*.png".
                    openFileDialog.Filter = private_clsLanguages.GetText("global.Picture", bradavel.foundation._Variables.static_LanguageNamespace, "Picture") + " (." + private_clsSettingsTable.GetSetting("DefaultPictureFormat") + ")|*." + private_clsSettingsTable.GetSetting("DefaultPictureFormat");
                    openFileDialog.Multiselect = false;

                    // The last folder is remembered per form type and Name, under a key such as
                    // briraRo.windows.forms.frmPicture.frmPicture.ctlButton_Browse_Click.path. An
                    // empty value leaves the dialog's own default folder.
                    if (private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".ctlButton_Browse_Click.path").ToString() != "")
                        openFileDialog.InitialDirectory = private_clsSettings.GetSetting("string", this.GetType().FullName + "." + this.Name + ".ctlButton_Browse_Click.path").ToString();
                    if (openFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        // The folder is stored before the image is loaded, so it is remembered
                        // even if the file then fails to load and the catch reports the error.
                        private_clsSettings.SetSetting("string", this.GetType().FullName + "." + this.Name + ".ctlButton_Browse_Click.path", System.IO.Path.GetDirectoryName(openFileDialog.FileName));
                        pictureBox_Picture.Image = Image.FromFile(openFileDialog.FileName);

                        ctlLabel_Info.Visible = true;
                        // The label shows the full path on one line and the pixel size on the
                        // next. For an 800 by 600 image the second line reads "(Width 800, Height
                        // 600)", with the words translated.
                        ctlLabel_Info.Text = openFileDialog.FileName + Environment.NewLine + "(" + private_clsLanguages.GetText("global.Width", bradavel.foundation._Variables.static_LanguageNamespace, "Width") + " " + pictureBox_Picture.Image.Size.Width + ", " + private_clsLanguages.GetText("global.Height", bradavel.foundation._Variables.static_LanguageNamespace, "Height") + " " + pictureBox_Picture.Image.Size.Height + ")";

                        private_CurrentFileName = openFileDialog.FileName;
                    }
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }
            #region Layout and Translate
            /// <summary>
            /// The info label starts hidden and becomes visible only after a file is chosen in the
            /// browse handler. In SHOW mode only the right button stays visible, because nothing
            /// can be browsed or saved there.
            /// </summary>
            protected void SetLayout()
            {
                try
                {
                    if (input_ActionType == "SHOW")
                    {
                        ctlButton_Left.Visible = false;
                        ctlButton_Right.Visible = true;

                        ctlButton_Browse.Visible = false;
                    }
                    else
                    {
                        ctlButton_Left.Visible = true;
                        ctlButton_Right.Visible = true;
                    }

                    ctlButton_Browse.SetLayout();
                    ctlLabel_Info.SetLayout();
                    ctlLabel_Info.Visible = false;
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }

            /// <summary>
            /// Only the ADD and UPDATE branches set the left button's text. In SHOW mode it keeps
            /// its previous text, since SetLayout hides it anyway.
            /// </summary>
            public void SetTexts()
            {
                try
                {
                    if (input_ActionType == "ADD")
                    {
                        ctlButton_Left.Text = private_clsLanguages.GetText("global.Create", bradavel.foundation._Variables.static_LanguageNamespace, "Create");
                        ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
                    }
                    else if (input_ActionType == "UPDATE")
                    {
                        ctlButton_Left.Text = private_clsLanguages.GetText("global.Update", bradavel.foundation._Variables.static_LanguageNamespace, "Update");
                        ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel", bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
                    }
                    else
                    {
                        ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
                    }

                    // This key is looked up in the application's language namespace rather than
                    // the shared one used for the other texts.
                    ctlButton_Browse.Text = private_clsLanguages.GetText("global.BrowsePicture", briraRo.foundation._Variables.static_LanguageNamespace, "Browse for picture");
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }
            #endregion

            #region Action functions
            /// <summary>
            /// This method does the ADD save and reports back only through BeginInvoke, so every
            /// form update happens on the UI thread. The endWait delegate closes the dialog with OK
            /// only after Create has returned without throwing.
            /// </summary>
            private void CreatePicture()
            {
                MethodInvoker endWait = null;

                try
                {
                    // Progress texts from clsPictures are forwarded to the wait display only while
                    // Create runs; on an exception the catch unsubscribes.
                    clsPictures.GetState += new clsPictures.clsPictures_State_EventHandler(clsPictures_GetState);
                    // A new Bitmap copied from the displayed image is passed, together with the
                    // foreign key attribute, parent id and file path, so Create does not receive
                    // the picture box's own image object.
                    new clsPictures(briraRo.foundation._Variables.static_clsData).Create(input_PictureFKAttribute, input_ParentID, new Bitmap(pictureBox_Picture.Image), private_CurrentFileName);
                    clsPictures.GetState -= new clsPictures.clsPictures_State_EventHandler(clsPictures_GetState);

                    if (endWait == null) endWait = delegate()
                    {
                        WaitStop();
                        Cursor.Current = Cursors.Default;

                        DialogResult = DialogResult.OK;
                        Close();
                    };

                    // Closing is posted to the UI thread; on failure the catch ends the wait state
                    // and shows the error on the UI thread.
                    BeginInvoke(endWait);
                }
                catch (Exception except)
                {
                    // The handler is removed again here because the exception can occur after
                    // subscribing and before the normal removal above, which would otherwise leave
                    // it attached.
                    clsPictures.GetState -= new clsPictures.clsPictures_State_EventHandler(clsPictures_GetState);

                    // Re-enabling the buttons lets the user retry or pick another file after the
                    // error has been shown.
                    BeginInvoke((MethodInvoker)delegate()
                    {
                        WaitStop();
                        Cursor.Current = Cursors.Default;

                        ctlButton_Browse.Enabled = true;
                        ctlButton_Left.Enabled = true;

                        clsMessaging.ShowError(except, this);
                    });
                }
            }
            #endregion

            #region Subfunctions
            /// <summary>
            /// Called by clsPictures while Create runs; each progress text it raises replaces the
            /// wait display's text.
            /// </summary>
            private void clsPictures_GetState(string _Text)
            {
                try
                {
                    SetWaitText(_Text);
                }
                catch (Exception except)
                {
                    clsMessaging.ShowError(except, this);
                }
            }
            #endregion
        }
    }
}
