/*
 * Shows a chat window with a grid of users on the left and, on the right, a message pane, an input
 * box and a Send button for the user whose row is active. Load marks the chat as open, sets texts
 * and layout, and starts a wait display. Shown fills the user grid, ends the wait and activates a
 * row. Through AfterRowActivate, that activation starts private_clsChat for the current user and
 * the row's user. Incoming messages arrive through the MessageArrived event and are added to the
 * pane on the UI thread, while Send writes through WriteMessage and echoes the stored rows.
 * Closing clears the open flag, ends the chat and detaches the static event handlers attached in
 * Shown.
 */
using System;
using System.Windows.Forms;
using bradavel.windows.forms.foundation;
using bradavel.windows.messaging;
using bradavel.languages.foundation;
using bradavel.users.windows.login;
using bradavel.users.foundation;
using bradavel.users.data;
using bradavel.resources.images;
using bradavel.data;
using bradavel.users.data.entities;
using Infragistics.Win.UltraWinGrid;

namespace bradavel.users.windows.forms
{
    public partial class frmUserChat : frmStandard
    {
        #region Definitions

        clsLanguages private_clsLanguages = new clsLanguages();
        bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();
        bradavel.users.data.clsUsers private_clsUsers = new bradavel.users.data.clsUsers(bradavel.data._Variables.current_clsData);
        /// <summary>
        /// Both data objects are built on the shared current_clsData. private_clsChat lives as long
        /// as the form: each row activation restarts it with a new partner, and FormClosing ends
        /// it.
        /// </summary>
        clsChat private_clsChat = new clsChat(bradavel.data._Variables.current_clsData);

        #endregion

        #region Constructors

        /// <summary>
        /// The grid handlers are attached in code after InitializeComponent. InitializeLayout adds
        /// the Image column that InitializeRow fills, so both must be attached before the grid is
        /// loaded in Shown.
        /// </summary>
        public frmUserChat()
        {
            InitializeComponent();

            // add events
            this.ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            this.ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            this.ctlGridDataTable_Users.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(ctlGridDataTable_Users_InitializeLayout);
            this.ctlGridDataTable_Users.InitializeRow += new InitializeRowEventHandler(ctlGridDataTable_Users_InitializeRow);
        }

        #endregion

        #region Events consumed

        private void frmUserChat_Load(object sender, EventArgs e)
        {
            try
            {
                // The shared flag stays true until frmUserChat_FormClosing sets it back to false.
                bradavel.users.foundation._Variables.static_ChatIsOpen = true;

                //set texts
                if (this.input_WithSetTexts) SetTexts();

                // wait
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                // The wait display started here is stopped in frmUserChat_Shown once the user grid
                // has been loaded.
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                // load
                SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void frmUserChat_Shown(object sender, EventArgs e)
        {
            try
            {
                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    // These handlers go onto static events, so FormClosing removes them again;
                    // otherwise the events would keep calling into this form after it has closed.
                    clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    clsLogin.ContextSwitched += new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }

                // icon
                if (this.input_Parent != null) this.Icon = this.input_Parent.Icon;

                // Loading raises InitializeRow for each row, which hides the current user's row
                // before the activation loop below runs.
                Load_ctlGridDataTable_Users();

                // place focus
                this.ctlTextBox_Message.Select(); this.ctlTextBox_Message.Focus();

                this.WaitStop();
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

                // activate first row
                if (this.ctlGridDataTable_Users.Rows.Count > 0)
                    foreach (UltraGridRow gridRow in this.ctlGridDataTable_Users.Rows)
                        if (gridRow.Hidden == false)
                        {
                            // With a Tag, only the visible row whose ID text equals Tag.ToString()
                            // is activated, so Tag 7 activates the row with ID 7. If no row
                            // matches, no row becomes active and no chat starts. Without a Tag,
                            // the first visible row is taken.
                            if (Tag != null)
                            {
                                if (gridRow.Cells["ID"].Value.ToString() == Tag.ToString())
                                {
                                    // Activating the row raises AfterRowActivate, which starts the
                                    // chat with this row's user.
                                    gridRow.Activate();
                                    break;
                                }
                            }
                            else
                            {
                                gridRow.Activate();
                                break;
                            }
                        }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void frmUserChat_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                bradavel.users.foundation._Variables.static_ChatIsOpen = false;
                // Ends the chat started by the most recent row activation.
                private_clsChat.End();

                if (bradavel.windows._Variables.static_IsRuntime == true)
                {
                    // A new delegate over the same method and target compares equal to the one
                    // added in Shown, so -= removes that subscription.
                    clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                    clsLogin.ContextSwitched -= new clsLogin.clsLogin_ContextSwitched_EventHandler(clsLogin_ContextSwitched);
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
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
                // Closing runs frmUserChat_FormClosing, which ends the chat and detaches the
                // static handlers.
                this.Close();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        protected void clsLanguages_LanguageChanged()
        {
            try
            {
                // SetTexts also resets the window title to the user name, replacing any "Chat
                // with" title set by a row activation.
                if (this.input_WithSetTexts) SetTexts();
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

        private void ctlGridDataTable_Users_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            try
            {
                // Inserting at index 0 makes the status image the first column. The column is
                // unbound and gets its value per row in InitializeRow.
                var columnImage = e.Layout.Bands[0].Columns.Insert(0, "Image");
                columnImage.DataType = typeof(System.Drawing.Image);
                columnImage.CellAppearance.ImageHAlign = Infragistics.Win.HAlign.Center;
                columnImage.CellAppearance.ImageVAlign = Infragistics.Win.VAlign.Middle;
                columnImage.MaxWidth = 20;
                columnImage.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Image;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlGridDataTable_Users_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            try
            {
                // IsOnline is compared as text, so only a value whose string form is "1" shows the
                // enabled image; any other value, including 0, shows the disabled one.
                if (e.Row.Cells["IsOnline"].Value.ToString() == "1") e.Row.Cells["Image"].Value = bradavel.resources.images.large.enabled_win_color_large;
                else e.Row.Cells["Image"].Value = bradavel.resources.images.large.disabled_win_color_large;

                // A locked user is marked by setting italics on the IsLocked cell only.
                if (e.Row.Cells["IsLocked"].Value.ToString() == "1") e.Row.Cells["IsLocked"].Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.True;

                // hide current user
                if (e.Row.Cells["ID"].Value.ToString() == bradavel.users.data._Variables.current_clsUser.UserID.ToString()) e.Row.Hidden = true;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlGridDataTable_Users_AfterRowActivate(object sender, EventArgs e)
        {
            try
            {
                // The title names the partner from the active row's User cell.
                this.Text = "Chat with " + this.ctlGridDataTable_Users.ActiveRow.Cells["User"].Value.ToString();

                // clear messages
                this.ctlChat_Messages.Clear();
                // Clearing both the pane and return_LastMessage makes the new conversation start
                // empty when the partner changes.
                this.ctlChat_Messages.return_LastMessage = null;

                // events
                private_clsChat.MessageArrived -= new clsChat.clsChat_MessageArrived_EventHandler(private_clsChat_MessageArrived);
                // Removing before adding keeps exactly one subscription, so repeated row
                // activations do not show each arriving message more than once.
                private_clsChat.MessageArrived += new clsChat.clsChat_MessageArrived_EventHandler(private_clsChat_MessageArrived);

                // start
                private_clsChat.Start(bradavel.users.data._Variables.current_clsUser.UserID, Convert.ToInt32(this.ctlGridDataTable_Users.ActiveRow.Cells["ID"].Value.ToString()));
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void private_clsChat_MessageArrived(string _MessageType, int _UserLocalID, string _UserLocal, int _UserRemoteID, string _UserRemote, int _MessageID, string _Message, bool _OldMessage, DateTime _Created)
        {
            try
            {
                // Invoke runs the block on the thread that owns the form and waits for it to
                // finish, so the chat control is touched only from the UI thread, whatever thread
                // raised MessageArrived.
                this.Invoke(new System.Windows.Forms.MethodInvoker(delegate
                    {
                        // clsChat names its message types after the sender: RemoteUser messages are
                        // shown under the remote user's name and LocalUser messages under the local
                        // user's name. Any other message type is dropped.
                        if (_MessageType == bradavel.windows.controls.MessageType.RemoteUser.ToString()) this.ctlChat_Messages.AddMessage(bradavel.windows.controls.MessageType.RemoteUser, _MessageID, _Message, _UserRemote, _OldMessage, _Created);
                        if (_MessageType == bradavel.windows.controls.MessageType.LocalUser.ToString()) this.ctlChat_Messages.AddMessage(bradavel.windows.controls.MessageType.LocalUser, _MessageID, _Message, _UserLocal, _OldMessage, _Created);
                    }
                ));
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ctlButton_Send_Click(object sender, EventArgs e)
        {
            try
            {
                // An empty box sends nothing; any other text, even whitespace only, is written.
                if (this.ctlTextBox_Message.Text != "")
                {
                    // WriteMessage takes the remote user's ID first and the local ID second, the
                    // reverse of the order used by Start. Each returned row is shown as a
                    // LocalUser message with the row's ID, UserFROM and Created, the typed text,
                    // and marked as not old. With no active row, ActiveRow is null and the error
                    // goes to ShowError.
                    foreach (System.Data.DataRow dataRow in private_clsChat.WriteMessage(Convert.ToInt32(this.ctlGridDataTable_Users.ActiveRow.Cells["ID"].Value.ToString()), bradavel.users.data._Variables.current_clsUser.UserID, this.ctlTextBox_Message.Text, 0).Rows)
                        this.ctlChat_Messages.AddMessage(bradavel.windows.controls.MessageType.LocalUser, Convert.ToInt32(dataRow["ID"].ToString()), this.ctlTextBox_Message.Text, dataRow["UserFROM"].ToString(), false, Convert.ToDateTime(dataRow["Created"].ToString()));

                    // The box is cleared only after the write succeeds, so a write that throws
                    // leaves the typed text in place.
                    this.ctlTextBox_Message.Text = "";
                }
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
                // The left button has no action on this form, so it is hidden.
                this.ctlButton_Left.Visible = false;

                // border style
                this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;

                this.ctlTextBox_Message.SetLayout();
                this.ctlButton_Send.SetLayout();

                // length
                this.ctlButton_Send.Height = this.ctlTextBox_Message.Height;
                // Making Send the AcceptButton lets Enter in the message box send the text.
                this.AcceptButton = this.ctlButton_Send;

                // place focus
                this.ctlTextBox_Message.Select(); this.ctlTextBox_Message.Focus();

                // Hides the grid's own context menu for this list.
                this.ctlGridDataTable_Users.ContextMenuStrip_ctlGrid.Visible = false;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        public void SetTexts()
        {
            try
            {
                // Falls back to "Close" when the language text is not found.
                this.ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
                
                // This title holds only until a row activation sets the "Chat with" title.
                this.Text = bradavel.users.data._Variables.current_clsUser.UserName;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void Load_ctlGridDataTable_Users()
        {
            try
            {
                // The input_ settings are assigned before Load and SetLayout are called.
                // Afterwards the header row and the IsAdmin, IsLocked and IsOnline columns are
                // hidden, while InitializeRow still reads IsOnline and IsLocked from the rows.
                this.ctlGridDataTable_Users.input_DataTable = private_clsUsers.GetUsers();
                this.ctlGridDataTable_Users.input_IDColumnHidden = true;
                this.ctlGridDataTable_Users.input_AllowAddNew = false;
                this.ctlGridDataTable_Users.input_AllowDelete = false;
                this.ctlGridDataTable_Users.input_AllowUpdate = false;
                this.ctlGridDataTable_Users.input_WithAutoSizeColumns = true;
                this.ctlGridDataTable_Users.input_WithColumnChooser = false;
                this.ctlGridDataTable_Users.input_WithFilterRow = false;
                this.ctlGridDataTable_Users.input_WithFullRowSelect = true;
                this.ctlGridDataTable_Users.input_WithRowSelectors = false;
                this.ctlGridDataTable_Users.input_WithGroupByBox = false;
                this.ctlGridDataTable_Users.Load();
                this.ctlGridDataTable_Users.SetLayout();
                this.ctlGridDataTable_Users.DisplayLayout.Bands[0].ColHeadersVisible = false;
                this.ctlGridDataTable_Users.DisplayLayout.Bands[0].Columns["IsAdmin"].Hidden = true;
                this.ctlGridDataTable_Users.DisplayLayout.Bands[0].Columns["IsLocked"].Hidden = true;
                this.ctlGridDataTable_Users.DisplayLayout.Bands[0].Columns["IsOnline"].Hidden = true;
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        #endregion
    }
}
