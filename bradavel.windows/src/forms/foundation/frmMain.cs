/*
 * Runs the application's MDI main window: it applies layout and language settings, scans a plug-in
 * folder for module assemblies, lists the modules the user may open in a docked explorer bar, and
 * opens them by click or by keyboard shortcut within each module's window limit. Background
 * threads started in Shown and Activated poll for new plug-in files, for login validity and for
 * unread chat. The scan is posted back to the UI thread, and the chat window is opened there
 * through Invoke. When the login check fails, a one-second timer counts down in the status bar and
 * then closes the form, which saves the navigation width, logs the user off and ends the
 * application context. Static running flags keep each polling job from overlapping itself. The
 * global _Variables classes carry the connection, user, culture and module collection shared with
 * the rest of the program.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using bradavel.foundation;
using bradavel.foundation.settings;
using bradavel.foundation.security;
using bradavel.foundation.threading;
using bradavel.windows.controls;
using bradavel.windows;
using bradavel.windows.@dynamic;
using bradavel.windows.messaging;
using bradavel.languages.foundation;
using bradavel.resources;
using bradavel.layout.foundation;
using bradavel.layout.windows;
using bradavel.data.enums;
using bradavel.users.data;
using bradavel.users.foundation;
using System.ComponentModel;
using System.Runtime.Remoting;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win;

namespace bradavel.windows.forms.foundation
{
    /// <summary>
    /// Main MDI container of the application. Each loaded module gets this form as its MDI
    /// container, so module windows open inside it and show up in the window list panel of the
    /// status bar. The four static running flags below are shared by every frmMain instance and by
    /// the worker threads. The instance fields hold key state, the shutdown countdown and the
    /// layout, language, settings and resource helpers.
    /// </summary>
    public class frmMain : frmBase
    {
        /// <summary>
        /// Win32 call that overwrites one window style word. SetMDIBorderStyle uses it to write
        /// back the edited normal and extended styles of the MDI client. The value is declared as
        /// Int32, which is wide enough for the border bits changed here.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern Int32 SetWindowLong(IntPtr hWnd, Int32 Index, Int32 Value);

        /// <summary>
        /// Reads the current style word, so SetMDIBorderStyle can change only the border bits and
        /// write back every other style bit the window already has.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern Int32 GetWindowLong(IntPtr hWnd, Int32 Index);

        /// <summary>
        /// Win32 index of the normal window style word for GetWindowLong and SetWindowLong.
        /// GWL_EXSTYLE below selects the extended style word instead.
        /// </summary>
        private const Int32 GWL_STYLE = -16;
        private const Int32 GWL_EXSTYLE = -20;
        /// <summary>
        /// Border bits edited by SetMDIBorderStyle. WS_BORDER is the thin line border in the normal
        /// style word, and WS_EX_CLIENTEDGE is the sunken edge in the extended style word, so each
        /// must be applied to its own word and the two must not be swapped.
        /// </summary>
        private const Int32 WS_BORDER = 0x00800000;
        private const Int32 WS_EX_CLIENTEDGE = 0x00000200;

        /// <summary>
        /// Called with zero position and size plus the no-move and no-size flags, so placement
        /// stays as it is. The call serves only to make Windows apply the edited frame styles.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern int SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, uint uFlags);

        /// <summary>
        /// SetWindowPos option bits. Each is a distinct power of two, so they combine with bitwise
        /// OR. SetMDIBorderStyle passes NOACTIVATE, NOMOVE, NOSIZE, NOZORDER, NOOWNERZORDER and
        /// FRAMECHANGED, which add up to 0x0237.
        /// </summary>
        private const uint SWP_NOSIZE = 0x0001;
        private const uint SWP_NOMOVE = 0x0002;
        private const uint SWP_NOZORDER = 0x0004;
        private const uint SWP_NOREDRAW = 0x0008;
        private const uint SWP_NOACTIVATE = 0x0010;
        private const uint SWP_FRAMECHANGED = 0x0020;
        private const uint SWP_SHOWWINDOW = 0x0040;
        private const uint SWP_HIDEWINDOW = 0x0080;
        private const uint SWP_NOCOPYBITS = 0x0100;
        private const uint SWP_NOOWNERZORDER = 0x0200;
        private const uint SWP_NOSENDCHANGING = 0x0400;

        /// <summary>
        /// True while CheckForInteraction is working, so the next interval tick returns at once
        /// instead of calling CheckLogin again. It is static, so all frmMain instances and threads
        /// share one value.
        /// </summary>
        private static bool _InteractionThreadIsRunning = false;
        /// <summary>
        /// Guard for CheckForChat. It is set before the unread-message query and cleared after it
        /// or in the catch, so a slow query is not overlapped by the next chat interval.
        /// </summary>
        private static bool _ChatThreadIsRunning = false;
        /// <summary>
        /// Guard for CheckForPlugIns. The scan runs on the UI thread, either posted there by
        /// InitializeCheckForPlugIns or called directly by clsLogin_ContextSwitched. The flag is
        /// cleared at the end of the method on both the success and the error path.
        /// </summary>
        private static bool _CheckForPlugInsIsRunning = false;
        /// <summary>
        /// Guard for the Shutdown timer handler. A tick that finds it true does nothing except mark
        /// the shutdown as automatic.
        /// </summary>
        private static bool _ShutdownIsRunning = false;
        /// <summary>
        /// Settings store for the navigation pane width, read in ApplySettings and written in
        /// SaveSettings, and for the chosen culture written in
        /// ToolStripMenuItem_SetLanguageTo_Click.
        /// </summary>
        private clsSettings private_clsSettings = new clsSettings();
        /// <summary>
        /// Text lookup. GetText takes a key, the language namespace and an English default text.
        /// LoadLanguageFiles fills the language DataSet that SetLayout reads to build the language
        /// menu.
        /// </summary>
        private clsLanguages private_clsLanguages = new clsLanguages();
        /// <summary>
        /// Layout store. GetLayout takes a key, the value to keep when nothing is stored and the
        /// layout namespace, and returns an object that callers cast to Color or
        /// UIElementBorderStyle. SetFont applies stored fonts by key.
        /// </summary>
        private clsLayout private_clsLayout = new clsLayout();
        /// <summary>
        /// Image lookup used by SetLayout for the align and user-switch menu icons, chosen by image
        /// name plus the configured platform, colour and size.
        /// </summary>
        private clsResources private_clsResources = new clsResources();

        /// <summary>
        /// Callback signature for switching the user context. The handler receives this form.
        /// </summary>
        public delegate void input_DelegateChangeUserContext(frmMain _Target);
        /// <summary>
        /// Set by the code that creates the form. ToolStripMenuItem_ChangeUserContext_Click calls
        /// it with this form, and while it is null that menu entry does nothing.
        /// </summary>
        public input_DelegateChangeUserContext input_ChangeUserContext;

        /// <summary>
        /// Login window that stays open during startup. It is typed as object and cast to Form in
        /// frmMain_Shown, where it is closed. Null skips the close.
        /// </summary>
        public object input_frmLogin;

        /// <summary>
        /// False until frmMain_Shown has run, so resizes raised while the form is built and loaded
        /// leave the dock pane alone.
        /// </summary>
        private bool private_IsInitialized = false;
        /// <summary>
        /// Not static, so each form has its own value. It is set by FormClosing, by the first
        /// Shutdown tick and by CheckForInteraction when the login check fails, and no code here
        /// resets it. While it is true, the catch blocks of SetLayout, SetTexts, SetMDIBorderStyle,
        /// AddExplorerBarItem and the polling methods stay silent.
        /// </summary>
        private bool static_FormIsClosing = false;
        /// <summary>
        /// Seconds left on the automatic shutdown countdown shown in the status bar. Shutdown
        /// decrements it on each tick and closes the form once it reads 0.
        /// </summary>
        private int _ShutdownSequenz = 60;
        /// <summary>
        /// Reason text delivered through CheckLogin's out parameter. It is appended to the
        /// countdown message after "No Permission:".
        /// </summary>
        private string _ShutdownMessage = "";
        /// <summary>
        /// Tells FormClosing whether the close came from the countdown. Only Shutdown sets it, and
        /// nothing clears it.
        /// </summary>
        private bool _IsAutoShutdown = false;

        /// <summary>
        /// Modifier state recorded by frmMain_KeyDown, then read and cleared by frmMain_KeyPress.
        /// </summary>
        private bool private_IsControlKey = false;
        private bool private_IsShiftKey = false;
        /// <summary>
        /// Prefixes used to build shortcut strings. A module's return_PlugInShortcut must use these
        /// exact upper-case words, with CTRL before SHIFT and joined by "+", for example
        /// "CTRL+SHIFT+O". Otherwise the string comparison in frmMain_KeyPress never matches.
        /// </summary>
        private string private_ControlKey = "CTRL";
        private string private_ShiftKey = "SHIFT";
        /// <summary>
        /// Holds the numeric key code from KeyDown as text, such as "79", until KeyPress turns it
        /// into the character "O".
        /// </summary>
        private string private_CurrentKey = "";

        /// <summary>
        /// Designer container for the dock manager, the context menu and the tooltip. Dispose
        /// releases it together with the form.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Holds the single dock area keyed "Navigation" that hosts the explorer bar. SetLayout,
        /// SetTexts, ApplySettings, SaveSettings and frmMain_Resize reach the pane through that key
        /// or through PaneFromControl.
        /// </summary>
        private Infragistics.Win.UltraWinDock.UltraDockManager ultraDockManager_Main;
        /// <summary>
        /// Navigation list of modules. Groups are keyed by a module's main group key, and items are
        /// keyed by the module file path, which is what MouseDown and SetTexts match against.
        /// </summary>
        private Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar ultraExplorerBar_Main;
        /// <summary>
        /// Designer-created parts of the dock manager for unpinned and auto-hidden panes. After
        /// InitializeComponent, no code in this form touches them.
        /// </summary>
        private Infragistics.Win.UltraWinDock.AutoHideControl _frmBaseAutoHideControl;
        private Infragistics.Win.UltraWinDock.WindowDockingArea windowDockingArea1;
        private Infragistics.Win.UltraWinDock.DockableWindow dockableWindow1;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _frmBaseUnpinnedTabAreaBottom;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _frmBaseUnpinnedTabAreaTop;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _frmBaseUnpinnedTabAreaRight;
        private Infragistics.Win.UltraWinDock.UnpinnedTabArea _frmBaseUnpinnedTabAreaLeft;
        /// <summary>
        /// Public status bar with four panels keyed in InitializeComponent. Misc carries the test
        /// and shutdown banners, Environment and Server show connection details, and Windows lists
        /// the open MDI windows.
        /// </summary>
        public Infragistics.Win.UltraWinStatusBar.UltraStatusBar ultraStatusBar_Main;
        /// <summary>
        /// Assigned as the form's ContextMenuStrip in InitializeComponent. It holds the align,
        /// user-context, language and chat entries.
        /// </summary>
        public System.Windows.Forms.ContextMenuStrip contextMenuStrip_Main;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_AlignCascade;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_AlignHorizontal;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_AlignVertical;
        private System.Windows.Forms.ToolStripSeparator ToolStripMenuItem_Line1;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_ChangeUserContext;
        /// <summary>
        /// Parent of the language list. Its drop-down items are built once in SetLayout, one per
        /// culture, each named after its culture code.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_SetLanguageTo;
        /// <summary>
        /// Hidden by SetLayout while no user is logged in. Its click handler is also called
        /// directly by CheckForChat with a user ID as sender.
        /// </summary>
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Chat;
        /// <summary>
        /// Designer tooltip component. Explorer bar items get their tooltips through their own
        /// ToolTipText instead.
        /// </summary>
        private System.Windows.Forms.ToolTip toolTip_Main;

        /// <summary>
        /// Only builds the controls. Plug-ins, layout, texts and saved settings are applied later
        /// in Load and Shown.
        /// </summary>
        public frmMain()
        {
            // Creates the controls and wires the form's Load, Shown, Activated, KeyDown, KeyPress,
            // Resize and FormClosing handlers, so none of them run before this call.
            this.InitializeComponent();

            // Painting goes to an off-screen buffer first, which avoids flicker when the large
            // centred background image is redrawn.
            DoubleBuffered = true;
        }

        /// <summary>
        /// Sets this form as the application context's main form, empties the navigation bar, and
        /// applies background, layout, texts and saved width.
        /// </summary>
        protected virtual void frmMain_Load(object sender, EventArgs e)
        {
            // Any exception stops the rest of Load and is shown to the user. The form still opens.
            try
            {
                // The context is null when the application was not started through it, and then no
                // main form is registered.
                if (_Variables.static_ApplicationContext != null)
                {
                    // With the context's MainForm set to this form, closing it ends the context's
                    // message loop.
                    _Variables.static_ApplicationContext.MainForm = this;
                }

                input_WithESC = false;

                // The wait cursor stays until the end of frmMain_Shown, which resets it to the
                // default cursor.
                Cursor.Current = Cursors.WaitCursor;
                // Items are cleared group by group before the groups themselves, so no item from
                // an earlier session remains.
                foreach (UltraExplorerBarGroup _Group in this.ultraExplorerBar_Main.Groups)
                {
                    this.ultraExplorerBar_Main.Groups[_Group.Index].Items.Clear();
                }
                this.ultraExplorerBar_Main.Groups.Clear();

                // The path is joined as executable path + configured name + "jpg" or "png", and no
                // dot is inserted here. jpg is preferred over png, and the built-in logo is used
                // when neither exists.
                if (System.IO.File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyBackgroundFilename + "jpg"))
                {
                    // Image.FromFile keeps the file open while the image is in use, so the
                    // background file cannot be replaced while the form shows it.
                    this.BackgroundImage = System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyBackgroundFilename + "jpg");
                }
                else if (System.IO.File.Exists(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyBackgroundFilename + "png"))
                {
                    this.BackgroundImage = System.Drawing.Image.FromFile(bradavel.foundation._Variables.static_ExecutablePath + bradavel.layout.foundation._Variables.static_LayoutCompanyBackgroundFilename + "png");
                }
                else
                {
                    // Built-in logo from the resources assembly, used when no company file is
                    // present.
                    this.BackgroundImage = resources.images.common.bradavel_logowithtext_white;
                }

                // Centred, not tiled, so the image appears once in the middle of the form whatever
                // its size.
                this.BackgroundImageLayout = ImageLayout.Center;

                // Layout, text and settings loading are skipped outside runtime, so the designer
                // can open the form without those stores.
                if (_Variables.static_IsRuntime)
                {
                    // SetLayout runs before SetTexts. It also builds the language menu and, when
                    // the language DataSet has no tables yet, loads the language files first.
                    this.SetLayout();
                    this.SetTexts();
                    // Runs last, so the saved navigation width is applied after the dock area is
                    // styled.
                    this.ApplySettings();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Starts the plug-in and interaction polling threads after the first show, then closes the
        /// login form.
        /// </summary>
        protected virtual void frmMain_Shown(object sender, EventArgs e)
        {
            // Errors while starting threads or closing the login form are shown, but the code
            // after the catch still runs.
            try
            {
                // Plug-in scanning and the language subscription happen only at runtime. The
                // interaction check below does not depend on this condition.
                if (_Variables.static_IsRuntime)
                {
                    // Subscribed here and removed in FormClosing, so a closed form is not called
                    // on a language change.
                    clsLanguages.LanguageChanged += new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);

                    // static_CheckForPlugIns turns periodic folder scanning on or off. With it
                    // off, no scan thread starts, and the only other caller of the scan in this
                    // form is clsLogin_ContextSwitched.
                    if (bradavel.foundation._Variables.static_CheckForPlugIns)
                    {
                        // Each polling job gets its own clsThreading object, held only in this
                        // local. The priority and name apply to the thread it starts.
                        clsThreading private_clsThreading = new clsThreading();
                        private_clsThreading.input_Interval = bradavel.foundation._Variables.static_PlugInCheckInterval;
                        // BelowNormal priority keeps the polling thread behind the UI thread when
                        // both compete for the processor.
                        private_clsThreading.input_ThreadPriority = System.Threading.ThreadPriority.BelowNormal;
                        // The affinity string "2" is passed as configured for all polling threads.
                        private_clsThreading.input_ProcessorAffinityString = "2";
                        private_clsThreading.input_WithInterval = true;
                        private_clsThreading.input_ThreadName = "Thread_CheckForPlugIns";
                        // The delegate runs on the worker thread. InitializeCheckForPlugIns only
                        // posts the actual scan to the UI thread, because the scan creates
                        // explorer bar groups and items.
                        private_clsThreading.StartThread(new clsThreading.input_DelegateVoid(this.InitializeCheckForPlugIns));
                    }
                }

                // Interaction polling checks the logged-in user's login state and starts the
                // shutdown countdown when the check fails. It runs whenever
                // static_CheckForInteraction is set, at runtime or not.
                if (_Variables.static_CheckForInteraction)
                {
                    // Same thread settings as the plug-in scan but with the interaction interval.
                    // This thread calls CheckLogin and CheckOnlineIsLocked directly on the worker
                    // thread.
                    clsThreading private_clsThreading = new clsThreading();
                    private_clsThreading.input_Interval = _Variables.static_InteractionCheckInterval;
                    private_clsThreading.input_ThreadPriority = System.Threading.ThreadPriority.BelowNormal;
                    private_clsThreading.input_ProcessorAffinityString = "2";
                    private_clsThreading.input_WithInterval = true;
                    private_clsThreading.input_ThreadName = "Thread_InteractionCheck";
                    // CheckForInteraction returns at once while no user is logged in, so this
                    // thread idles until a login exists.
                    private_clsThreading.StartThread(new clsThreading.input_DelegateVoid(this.CheckForInteraction));
                }

                // The login form stays open until the main window is visible, so no window-less
                // gap appears.
                if (input_frmLogin != null) { ((Form)input_frmLogin).Close(); }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }

            // This is set even if startup failed. Resize uses it to start syncing the navigation
            // pane height.
            this.private_IsInitialized = true;
            // Ends the wait cursor set at the start of frmMain_Load, after the threads are started
            // and the login form is closed.
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Runs on every activation of the main window. Its only job is the one-time start of chat
        /// polling.
        /// </summary>
        protected virtual void frmMain_Activated(object sender, EventArgs e)
        {
            try
            {
                // The flag is cleared at once, so later activations never start a second chat
                // polling thread.
                if (_Variables.static_CheckForChatMessages)
                {
                    _Variables.static_CheckForChatMessages = false;
                    clsThreading private_clsThreading = new clsThreading();
                    private_clsThreading.input_Interval = _Variables.static_ChatCheckInterval;
                    private_clsThreading.input_ThreadPriority = System.Threading.ThreadPriority.BelowNormal;
                    private_clsThreading.input_ProcessorAffinityString = "2";
                    private_clsThreading.input_WithInterval = true;
                    // Each of the three polling threads gets its own name, so they can be told
                    // apart in a debugger.
                    private_clsThreading.input_ThreadName = "Thread_ChatCheck";
                    // CheckForChat reads the inbox on the worker thread and switches to the UI
                    // thread only to open the chat window.
                    private_clsThreading.StartThread(new clsThreading.input_DelegateVoid(this.CheckForChat));
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Stops events, drops the loaded plug-in list, saves the navigation width, logs the user
        /// off and ends the application context.
        /// </summary>
        protected virtual void frmMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Errors here are shown, but e.Cancel is never set, so the form closes even after a
            // failure.
            try
            {
                // From now on, layout and polling errors are no longer shown to the user.
                static_FormIsClosing = true;

                if (_Variables.static_IsRuntime)
                {
                    // Mirrors the runtime-only subscription in frmMain_Shown. Removing a handler
                    // built from a new delegate works because delegates compare equal by target
                    // and method.
                    clsLanguages.LanguageChanged -= new clsLanguages.clsLanguages_LanguageChanged_EventHandler(clsLanguages_LanguageChanged);
                }

                // Clearing the list lets a fresh scan reload all modules.
                bradavel.foundation._Variables.static_PlugIns.Clear();

                // Saved before logoff and before the context ends, while the dock manager still
                // holds the current width.
                this.SaveSettings();

                // No logoff is recorded when nobody is logged in.
                if (users.data._Variables.current_clsUser != null)
                {
                    // A normal close logs off with an empty reason. An automatic shutdown passes
                    // the title, which then holds the countdown message.
                    if (!this._IsAutoShutdown)
                    {
                        users.data._Variables.current_clsUser.SetLogoff("");
                    }
                    else
                    {
                        users.data._Variables.current_clsUser.SetLogoff(this.Text);
                    }
                }

                if (_Variables.static_ApplicationContext != null)
                {
                    // ExitThread ends the message loop of the application context that
                    // frmMain_Load registered this form with.
                    _Variables.static_ApplicationContext.ExitThread();
                }
            } catch(Exception ex) {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// The navigation pane is kept as tall as the form, but only after the form is shown and
        /// only while it is docked.
        /// </summary>
        protected virtual void frmMain_Resize(object sender, EventArgs e)
        {
            try
            {
                if (this.private_IsInitialized)
                {
                    // A floating pane keeps its own size.
                    if (this.ultraDockManager_Main.PaneFromControl(this.ultraExplorerBar_Main).DockedState == Infragistics.Win.UltraWinDock.DockedState.Docked)
                    {
                        // Size is a struct, so the pane's size is copied, changed and assigned
                        // back, and changing the copy alone would not resize the pane. Example: a
                        // pane of 148×448 on a form 600 high becomes 148×600.
                        System.Drawing.Size Size = this.ultraDockManager_Main.PaneFromControl(this.ultraExplorerBar_Main).Size;
                        Size.Height = this.Height;
                        Size.Width = this.ultraDockManager_Main.PaneFromControl(this.ultraExplorerBar_Main).Size.Width;
                        this.ultraDockManager_Main.PaneFromControl(this.ultraExplorerBar_Main).Size = Size;
                    }
                }

                // Refresh repaints at once, so the centred background image is drawn for the new
                // size, even before initialisation has finished.
                this.Refresh();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Runs before KeyPress for the same key. It only stores state and does not handle the key
        /// itself.
        /// </summary>
        protected virtual void frmMain_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // KeyDown records the modifiers and key, and KeyPress builds the shortcut from
                // them. KeyPreview is on, so the form sees keys before the child windows do.
                private_IsControlKey = e.Control;
                private_IsShiftKey = e.Shift;
                // KeyValue is the numeric key code, stored here as text, for example "65" for the
                // A key.
                private_CurrentKey = e.KeyValue.ToString();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// KeyPress fires only for keys that produce a character, so a modifier pressed on its own
        /// never reaches the matching below.
        /// </summary>
        protected virtual void frmMain_KeyPress(object sender, KeyPressEventArgs e)
        {
            // A combination that matches no module still falls through to the reset at the end, so
            // an unmatched shortcut is simply dropped.
            try
            {
                // Only combinations with Ctrl and/or Shift are checked, so plain typing never
                // opens a module.
                if ((private_IsControlKey || private_IsShiftKey) && private_CurrentKey != "")
                {
                    // Only whether TryParse succeeds matters here. The parsed number itself is not
                    // used.
                    int tmp_KeyValue = 0;
                    string tmp_ShortCut = "";

                    // KeyDown stored the key code as a number string. That code is turned into its
                    // character, so a KeyValue of 71 becomes "G", and upper-cased to match
                    // shortcut texts such as "CTRL+SHIFT+G".
                    if (int.TryParse(private_CurrentKey, out tmp_KeyValue)) { private_CurrentKey = ((char)Convert.ToInt32(private_CurrentKey)).ToString(); }
                    // Upper-casing lets a lower-case character match shortcut texts written in
                    // capitals.
                    private_CurrentKey = private_CurrentKey.ToUpper();

                    if (private_CurrentKey != "" && private_CurrentKey != null)
                    {
                        // The three cases can't overlap. Ctrl alone gives "CTRL+X", Shift alone
                        // gives "SHIFT+X", and both give "CTRL+SHIFT+X".
                        if (private_IsControlKey && !private_IsShiftKey) { tmp_ShortCut = private_ControlKey + "+" + private_CurrentKey; }
                        if (!private_IsControlKey && private_IsShiftKey) { tmp_ShortCut = private_ShiftKey + "+" + private_CurrentKey; }
                        if (private_IsControlKey && private_IsShiftKey) { tmp_ShortCut = private_ControlKey + "+" + private_ShiftKey + "+" + private_CurrentKey; }

                        // Trace for Ctrl+Shift+O: KeyDown stored true, true and "79", the code
                        // turned "79" into "O", and the third case built "CTRL+SHIFT+O", which is
                        // now compared with each module's shortcut.
                        if (tmp_ShortCut != "")
                        {
                            // Every module whose shortcut matches is handled, so two modules
                            // sharing one shortcut would both open.
                            foreach (collections.PlugInInterfaceStandardItem _PlugInInterfaceStandardCollectionItem in _Variables.static_PlugInInterfaceStandardCollection)
                            {
                                // Shortcut texts are compared with ==, so the match is exact and
                                // case-sensitive.
                                if (_PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInShortcut == tmp_ShortCut)
                                {
                                    // Counts this module's open MDI windows. Reaching
                                    // return_PlugInMaxWindowCount stops a new window from loading
                                    // and brings an existing one forward instead.
                                    int _Count = 0;
                                    // Example with a limit of 2 and two matching windows open: the
                                    // second match raises _Count to 2, that window is restored and
                                    // focused, and no new one loads.
                                    bool _Load = true;
                                    // Every open MDI child is checked, including the windows of
                                    // other modules, and only the matches add to the count.
                                    foreach (Form _Form in this.MdiChildren)
                                    {
                                        // Tag is made non-null so ToString below cannot throw on
                                        // windows with no key.
                                        if (_Form.Tag == null) { _Form.Tag = ""; }
                                        // A window whose title has no "#" counts only if its title
                                        // equals the module name exactly or its Tag holds the
                                        // module key. A window with "#" in its title also counts
                                        // when its title merely contains the name.
                                        if ((_Form.Text.Contains(_PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInName) || _Form.Tag.ToString() == _PlugInInterfaceStandardCollectionItem.PlugIn.input_PlugInKey) && !_Form.Text.Contains("#"))
                                        {
                                            if (_Form.Text == _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInName || _Form.Tag.ToString() == _PlugInInterfaceStandardCollectionItem.PlugIn.input_PlugInKey) { _Count++; }
                                        }
                                        else
                                        {
                                            if (_Form.Text.Contains(_PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInName) || _Form.Tag.ToString() == _PlugInInterfaceStandardCollectionItem.PlugIn.input_PlugInKey) { _Count++; }
                                        }

                                        // The limit is checked inside the loop so the window that
                                        // reaches it is the one restored and focused. A max count
                                        // of 0 means no limit.
                                        if (_Count >= _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInMaxWindowCount && _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInMaxWindowCount != 0)
                                        {
                                            _Load = false;
                                            _Form.WindowState = FormWindowState.Normal;
                                            _Form.Focus();
                                            break;
                                        }
                                    }

                                    // _Load stays true when there are no child windows or the
                                    // limit was not reached.
                                    if (_Load)
                                    {
                                        // LoadInAppDomain comes from the module's
                                        // return_PlugInLoadInAppDomain, stored in the collection
                                        // item during the scan.
                                        if (_PlugInInterfaceStandardCollectionItem.LoadInAppDomain)
                                        {
                                            AppDomain dom;
                                            // The new AppDomain is named after the file without
                                            // its extension, so "orders.dll" gives "orders". The
                                            // domain is not unloaded here.
                                            dom = AppDomain.CreateDomain(_PlugInInterfaceStandardCollectionItem.FileName.Substring(0, _PlugInInterfaceStandardCollectionItem.FileName.Length - _PlugInInterfaceStandardCollectionItem.FileExtension.Length).ToString());
                                            // DoCallBack runs the module's Load inside the new
                                            // domain, not in the main one.
                                            dom.DoCallBack(new CrossAppDomainDelegate(_PlugInInterfaceStandardCollectionItem.PlugIn.Load));
                                        }
                                        else
                                        {
                                            // Runs in the current domain. The module then opens
                                            // its window as a child of this form through the
                                            // input_MDIContainer it received.
                                            _PlugInInterfaceStandardCollectionItem.PlugIn.Load();
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // After this block, CTRL+SHIFT+G also opens frmTicTacToe from
                    // bradavel.games.dll through clsDynamic, separately from the module list, so a
                    // module declaring that shortcut would open alongside it.
                    tmp_ShortCut = "";
                }

                // see: tictactoe
                if (private_IsControlKey && private_IsShiftKey && private_CurrentKey == "G") { new clsDynamic().ShowForm(bradavel.foundation._Variables.static_ExecutablePath + "bradavel.games.dll", "bradavel.games.tictactoe", "frmTicTacToe", false); }

                // The key state is reset after every key press, so a modifier from an earlier
                // press never joins the next key.
                private_IsControlKey = false;
                private_IsShiftKey = false;
                private_CurrentKey = "";
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Texts are refreshed only when input_WithSetTexts allows it.
        /// </summary>
        protected virtual void clsLanguages_LanguageChanged()
        {
            // Called when clsLanguages raises LanguageChanged, with the handler attached in
            // frmMain_Shown and detached in FormClosing.
            try
            {
                // input_WithSetTexts comes from frmBase. Only texts are refreshed here, not
                // colours or the language menu.
                if (this.input_WithSetTexts)
                {
                    this.SetTexts();
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// On a user context change, all menu items and loaded modules are dropped and the folder
        /// is scanned again under the new user's permissions.
        /// </summary>
        public virtual void clsLogin_ContextSwitched()
        {
            try
            {
                foreach (UltraExplorerBarGroup _Group in this.ultraExplorerBar_Main.Groups)
                {
                    this.ultraExplorerBar_Main.Groups[_Group.Index].Items.Clear();
                }
                this.ultraExplorerBar_Main.Groups.Clear();

                // Emptying the file-name list makes CheckForPlugIns treat every file in the folder
                // as new and load it again.
                bradavel.foundation._Variables.static_PlugIns.Clear();
                // Emptying the module collection stops shortcuts and clicks from reaching modules
                // that were loaded for the previous user.
                _Variables.static_PlugInInterfaceStandardCollection.Clear();

                // This is called directly, so it runs on the UI thread.
                CheckForPlugIns();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Opens the module whose item was clicked, under the same window-limit rule as the
        /// keyboard shortcut.
        /// </summary>
        private void ultraExplorerBar_Main_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                // The clicked element is found by position, so a click on a group header or empty
                // space finds no item and does nothing.
                UIElement _UIElement = this.ultraExplorerBar_Main.UIElement.ElementFromPoint(new Point(e.X, e.Y));
                // ElementFromPoint returns null when the point lies outside every element.
                if (_UIElement != null)
                {
                    // GetAncestor walks up from the element under the mouse, so a click on an
                    // item's image or its text still finds the item element.
                    ItemUIElementBase _ItemUIElementBase = (ItemUIElementBase)_UIElement.GetAncestor(typeof(ItemUIElementBase));
                    if (_ItemUIElementBase != null)
                    {
                        // Every module whose PathFile equals the item key is opened, just as every
                        // matching module opens in the shortcut path.
                        foreach (collections.PlugInInterfaceStandardItem _PlugInInterfaceStandardCollectionItem in _Variables.static_PlugInInterfaceStandardCollection)
                        {
                            // Item keys are module file paths, matched against PathFile.
                            if (_PlugInInterfaceStandardCollectionItem.PathFile == _ItemUIElementBase.Item.Key)
                            {
                                // Count for this click of the module's open windows, checked
                                // against its window limit after each window.
                                int _Count = 0;
                                bool _Load = true;
                                foreach (Form _Form in this.MdiChildren)
                                {
                                    // Here only the Tag counts, unlike the shortcut path, which
                                    // also matches on the window title.
                                    if (_Form.Tag == null) { _Form.Tag = ""; }
                                    // A module window counts only when its Tag holds the module
                                    // file path, the same value used as the item key.
                                    if (_Form.Tag.ToString() == _ItemUIElementBase.Item.Key) { _Count++; }

                                    // A max count of 0 means no limit. Once the limit is reached,
                                    // the last counted window is restored and focused instead of
                                    // opening another.
                                    if (_Count >= _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInMaxWindowCount && _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInMaxWindowCount != 0)
                                    {
                                        _Load = false;
                                        _Form.WindowState = FormWindowState.Normal;
                                        _Form.Focus();
                                        break;
                                    }
                                }

                                // Same loading rule as in frmMain_KeyPress, so both paths must be
                                // kept in step when the way modules start changes.
                                if (_Load)
                                {
                                    if (_PlugInInterfaceStandardCollectionItem.LoadInAppDomain)
                                    {
                                        AppDomain dom;
                                        dom = AppDomain.CreateDomain(_PlugInInterfaceStandardCollectionItem.FileName.Substring(0, _PlugInInterfaceStandardCollectionItem.FileName.Length - _PlugInInterfaceStandardCollectionItem.FileExtension.Length).ToString());
                                        dom.DoCallBack(new CrossAppDomainDelegate(_PlugInInterfaceStandardCollectionItem.PlugIn.Load));
                                    }
                                    else
                                    {
                                        // Runs the module's Load in the current domain, and the
                                        // module's window then opens inside this form.
                                        _PlugInInterfaceStandardCollectionItem.PlugIn.Load();
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// The three align entries call LayoutMdi, which arranges the MDI child windows of this
        /// form. This one cascades them, and the next two tile them horizontally or vertically.
        /// </summary>
        private void ToolStripMenuItem_AlignCascade_Click(object sender, EventArgs e)
        {
            try
            {
                LayoutMdi(MdiLayout.Cascade);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ToolStripMenuItem_AlignHorizontal_Click(object sender, EventArgs e)
        {
            try
            {
                LayoutMdi(MdiLayout.TileHorizontal);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        private void ToolStripMenuItem_AlignVertical_Click(object sender, EventArgs e)
        {
            try
            {
                LayoutMdi(MdiLayout.TileVertical);
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Lets the code that created the form swap the user. The delegate gets this form, so it
        /// can call public members such as clsLogin_ContextSwitched.
        /// </summary>
        private void ToolStripMenuItem_ChangeUserContext_Click(object sender, EventArgs e)
        {
            try
            {
                if (input_ChangeUserContext != null)
                {
                    // Called on the UI thread from the menu click, so the handler can work with
                    // this form's controls directly.
                    input_ChangeUserContext(this);
                }

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Handles both the parent entry and every language item, because SetLayout attaches this
        /// handler to each item it builds.
        /// </summary>
        private void ToolStripMenuItem_SetLanguageTo_Click(object sender, EventArgs e)
        {
            try
            {
                // The parent "Set language" entry also fires this handler and must not change the
                // culture.
                if (((ToolStripMenuItem)sender).Name == "ToolStripMenuItem_SetLanguageTo")
                {
                    return;
                }

                // reset menu
                foreach (ToolStripMenuItem _ToolStripMenuItem in this.ToolStripMenuItem_SetLanguageTo.DropDownItems)
                {
                    // Every drop-down item is cast to ToolStripMenuItem, so the list must hold
                    // only menu items, as SetLayout builds it.
                    _ToolStripMenuItem.Checked = false;
                    // Black text for all items here and red for the chosen one below, so the
                    // current language stands out.
                    _ToolStripMenuItem.ForeColor = Color.Black;
                }

                // set new culture
                if (((ToolStripMenuItem)sender).Name == "Default")
                {
                    // The item named "Default" maps to the system's current culture name, for
                    // example "de-CH".
                    bradavel.languages.foundation._Variables.static_currentCulture = System.Globalization.CultureInfo.CurrentCulture.Name;
                }
                else
                {
                    // Every other item carries its culture code in Name, for example "fr-FR".
                    bradavel.languages.foundation._Variables.static_currentCulture = ((ToolStripMenuItem)sender).Name;
                }
                ((ToolStripMenuItem)sender).Checked = true;
                ((ToolStripMenuItem)sender).ForeColor = Color.Red;
                // The choice is stored in the registry settings, so it applies at the next start.
                this.private_clsSettings.SetSetting("string", "currentCulture", bradavel.languages.foundation._Variables.static_currentCulture, bradavel.foundation._Variables.static_RegKeySettings);

                // load culture and set layout
                this.private_clsLanguages.LoadLanguageFiles(true);
                // SetLayout reapplies colours and fonts. The language list already exists, so its
                // items are kept and only the marks set above change.
                this.SetLayout();
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Reached from a menu click or from CheckForChat. Either way, the dynamic loader opens
        /// frmUserChat from bradavel.users.windows.dll with this form passed along.
        /// </summary>
        private void ToolStripMenuItem_Chat_Click(object sender, EventArgs e)
        {
            try
            {
                // A real menu click has non-null e and opens chat in general. A null e means
                // CheckForChat passed a sender user ID, which is handed to the chat form.
                if (e != null) { new clsDynamic().ShowForm(bradavel.foundation._Variables.static_ExecutablePath + "bradavel.users.windows.dll", "bradavel.users.windows.forms", "frmUserChat", this); } else { new clsDynamic().ShowForm(bradavel.foundation._Variables.static_ExecutablePath + "bradavel.users.windows.dll", "bradavel.users.windows.forms", "frmUserChat", sender, this); }

            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Applies colours and fonts from the layout store to the form, navigation bar, menu and
        /// status bar. Every GetLayout call passes the current value as the fallback.
        /// </summary>
        protected void SetLayout()
        {
            try
            {
                // SetFont applies the stored font for the key "frmMain" to this form before any
                // colours are read.
                this.private_clsLayout.SetFont(this, "frmMain", _Variables.static_LayoutNamespace);
                // GetLayout returns an object that must be a Color here. Any other type throws,
                // and because one try covers the whole method, the rest of the styling is skipped.
                this.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.BackColor", this.BackColor, _Variables.static_LayoutNamespace);
                this.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ForeColor", this.ForeColor, _Variables.static_LayoutNamespace);

                // The splitter bar blends from the form's fore colour to its back colour in a
                // vertical gradient, reusing the frmMain keys instead of having its own.
                this.ultraDockManager_Main.SplitterBarAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ForeColor", this.ultraDockManager_Main.SplitterBarAppearance.BackColor, _Variables.static_LayoutNamespace);
                this.ultraDockManager_Main.SplitterBarAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.BackColor", this.ultraDockManager_Main.SplitterBarAppearance.BackColor2, _Variables.static_LayoutNamespace);
                this.ultraDockManager_Main.SplitterBarAppearance.BackGradientStyle = GradientStyle.Vertical;

                // IsMdiContainer creates an MdiClient child control behind the MDI windows. It is
                // found by type because the form has no field for it.
                foreach (System.Windows.Forms.Control _Control in this.Controls)
                {
                    if (_Control is System.Windows.Forms.MdiClient)
                    {
                        _Control.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.BackColor", _Control.BackColor, _Variables.static_LayoutNamespace);
                        _Control.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ForeColor", _Control.ForeColor, _Variables.static_LayoutNamespace);
                        // Only the first MdiClient is styled; its native 3D border is removed.
                        this.SetMDIBorderStyle((System.Windows.Forms.MdiClient)_Control, System.Windows.Forms.BorderStyle.None);
                        break;
                    }
                }

                // The navigation pane can never be closed, only floated or pinned when allowed.
                this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Settings.AllowClose = DefaultableBoolean.False;

                // "Navigation" and Panes[0] refer to the dock area and its single pane built in
                // InitializeComponent, so renaming the key there breaks these lookups.
                if (_Variables.static_AllowNavigationFloatPin)
                {
                    this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Settings.AllowFloating = DefaultableBoolean.True;
                    this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Settings.AllowPin = DefaultableBoolean.True;
                    this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Settings.ShowCaption = DefaultableBoolean.True;
                }
                else
                {
                    this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Settings.AllowFloating = DefaultableBoolean.False;
                    this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Settings.AllowPin = DefaultableBoolean.False;
                    this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Settings.ShowCaption = DefaultableBoolean.False;
                }

                // Width of the splitter between the navigation pane and the MDI area, taken from
                // global settings.
                this.ultraDockManager_Main.SplitterBarWidth = _Variables.static_NavigationSplitterWidth;

                // Context menu colours have their own Default.* keys, which the language items
                // built below share.
                this.contextMenuStrip_Main.BackColor = (Color)this.private_clsLayout.GetLayout("Default.ContextMenuStrip.BackColor", this.contextMenuStrip_Main.BackColor, _Variables.static_LayoutNamespace);
                this.contextMenuStrip_Main.ForeColor = (Color)this.private_clsLayout.GetLayout("Default.ContextMenuStrip.ForeColor", this.contextMenuStrip_Main.ForeColor, _Variables.static_LayoutNamespace);
                // A custom renderer draws the context menu, and a new one is assigned on every
                // SetLayout call.
                this.contextMenuStrip_Main.Renderer = new bradavel.windows.controls.ContextMenuStripRenderer();
                // The parent language entry shows the default flag whatever culture is active.
                this.ToolStripMenuItem_SetLanguageTo.Image = resources.images.common.flag_default;

                // The language list is built once; later SetLayout calls keep the existing items.
                if (this.ToolStripMenuItem_SetLanguageTo.DropDownItems.Count == 0)
                {
                    // The languages DataSet is loaded on first use if it has no tables yet.
                    if (bradavel.languages.foundation._Variables.static_DataSetLanguages.Tables.Count == 0)
                    {
                        this.private_clsLanguages.LoadLanguageFiles(false);
                    }

                    // ToTable(true, ...) keeps each culture/description pair once, so duplicate
                    // text rows make no duplicate menu items.
                    DataTable _DataTable = new DataView(bradavel.languages.foundation._Variables.static_DataSetLanguages.Tables[bradavel.foundation._Variables.static_LanguageNamespace]).ToTable(true, "CultureInfo", "Description");
                    // One menu item per distinct culture and description pair, in the row order of
                    // the language table.
                    foreach (DataRow _DataRow in _DataTable.Rows)
                    {
                        ToolStripMenuItem _ToolStripMenuItem = new ToolStripMenuItem();
                        // Each item is named after its culture code, and the click handler reads
                        // that name as the new culture.
                        _ToolStripMenuItem.Name = _DataRow["CultureInfo"].ToString();
                        // Description is the visible text, while Name carries the code that the
                        // click handler reads.
                        _ToolStripMenuItem.Text = _DataRow["Description"].ToString();
                        _ToolStripMenuItem.BackColor = (Color)this.private_clsLayout.GetLayout("Default.ContextMenuStrip.BackColor", this.contextMenuStrip_Main.BackColor, _Variables.static_LayoutNamespace);
                        _ToolStripMenuItem.ForeColor = (Color)this.private_clsLayout.GetLayout("Default.ContextMenuStrip.ForeColor", this.contextMenuStrip_Main.ForeColor, _Variables.static_LayoutNamespace);
                        // Each item shares the parent entry's click handler, which tells them
                        // apart by Name.
                        _ToolStripMenuItem.Click += new EventHandler(this.ToolStripMenuItem_SetLanguageTo_Click);
                        // The startup culture is marked only by its check state. A later click
                        // also colours the chosen item red.
                        if (bradavel.languages.foundation._Variables.static_currentCulture == _DataRow["CultureInfo"].ToString())
                        {
                            _ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
                        }
                        else
                        {
                            _ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Unchecked;
                        }

                        // Cultures not listed here get no flag image.
                        switch (_DataRow["CultureInfo"].ToString())
                        {
                            // Several cultures share an image: de-CH and de-LI use the Swiss flag,
                            // it-CH and it-IT the Italian one, and fr-CH and fr-FR the French one.
                            case "de-CH":
                                _ToolStripMenuItem.Image = resources.images.common.flag_switzerland;
                                break;

                            case "it-CH":
                                _ToolStripMenuItem.Image = resources.images.common.flag_italy;
                                break;

                            case "fr-CH":
                                _ToolStripMenuItem.Image = resources.images.common.flag_france;
                                break;

                            case "de-DE":
                                _ToolStripMenuItem.Image = resources.images.common.flag_germany;
                                break;

                            case "de-LI":
                                _ToolStripMenuItem.Image = resources.images.common.flag_switzerland;
                                break;

                            case "de-AT":
                                _ToolStripMenuItem.Image = resources.images.common.flag_austria;
                                break;

                            case "en-US":
                                _ToolStripMenuItem.Image = resources.images.common.flag_usa;
                                break;

                            case "en-GB":
                                _ToolStripMenuItem.Image = resources.images.common.flag_england;
                                break;

                            case "it-IT":
                                _ToolStripMenuItem.Image = resources.images.common.flag_italy;
                                break;

                            case "fr-FR":
                                _ToolStripMenuItem.Image = resources.images.common.flag_france;
                                break;

                            case "es-ES":
                                _ToolStripMenuItem.Image = resources.images.common.flag_spain;
                                break;

                            case "default":
                                _ToolStripMenuItem.Image = resources.images.common.flag_default;
                                break;

                            case "nl-NL":
                                _ToolStripMenuItem.Image = resources.images.common.flag_holand;
                                break;
                        }

                        this.ToolStripMenuItem_SetLanguageTo.DropDownItems.Add(_ToolStripMenuItem);
                    }
                }

                // Menu icons come from the resource store by name, so the configured platform,
                // colour and size pick the image set.
                this.ToolStripMenuItem_AlignCascade.Image = this.private_clsResources.GetImage("alignC", _Variables.static_ToolStripMenuItem_ImagePlatform, _Variables.static_ToolStripMenuItem_ImageColor, _Variables.static_ToolStripMenuItem_ImageSize);
                this.ToolStripMenuItem_AlignHorizontal.Image = this.private_clsResources.GetImage("alignH", _Variables.static_ToolStripMenuItem_ImagePlatform, _Variables.static_ToolStripMenuItem_ImageColor, _Variables.static_ToolStripMenuItem_ImageSize);
                this.ToolStripMenuItem_AlignVertical.Image = this.private_clsResources.GetImage("alignV", _Variables.static_ToolStripMenuItem_ImagePlatform, _Variables.static_ToolStripMenuItem_ImageColor, _Variables.static_ToolStripMenuItem_ImageSize);
                this.ToolStripMenuItem_ChangeUserContext.Image = this.private_clsResources.GetImage("switch", _Variables.static_ToolStripMenuItem_ImagePlatform, _Variables.static_ToolStripMenuItem_ImageColor, _Variables.static_ToolStripMenuItem_ImageSize);
                this.ToolStripMenuItem_Chat.Image = resources.images.common.Chat;

                // OS themes are turned off for the explorer bar and the status bar, so the
                // Appearance objects assigned below decide how they look.
                this.ultraExplorerBar_Main.UseOsThemes = DefaultableBoolean.False;
                this.ultraStatusBar_Main.UseOsThemes = DefaultableBoolean.False;

                // Hover highlights the whole item cell, groups highlight on hover, items get no
                // indent, and the built-in context menu of the bar is turned off.
                this.ultraExplorerBar_Main.ItemSettings.HotTrackStyle = Infragistics.Win.UltraWinExplorerBar.ItemHotTrackStyle.Cell;
                this.ultraExplorerBar_Main.GroupSettings.HotTracking = DefaultableBoolean.True;
                this.ultraExplorerBar_Main.ItemSettings.Indent = 0;
                this.ultraExplorerBar_Main.ShowDefaultContextMenu = false;

                // Each appearance is built as a new object and assigned whole, so no values are
                // shared with the designer's appearance.
                Infragistics.Win.Appearance ultraExplorerBar_Main_Appearance = new Infragistics.Win.Appearance();
                // Keys mirror the property path, so
                // "frmMain.ultraExplorerBar_Main.Appearance.BackColor" styles this control's
                // Appearance.BackColor. Each block below follows the same pattern with five
                // colours and one font.
                ultraExplorerBar_Main_Appearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.Appearance.BackColor", this.ultraExplorerBar_Main.Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_Appearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.Appearance.BackColor2", this.ultraExplorerBar_Main.Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_Appearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.Appearance.ForeColor", this.ultraExplorerBar_Main.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_Appearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.Appearance.BorderColor", this.ultraExplorerBar_Main.Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_Appearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.Appearance.BorderColor2", this.ultraExplorerBar_Main.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                // SetFont takes the appearance by ref and may replace the object, so the
                // assignment to the control comes after it.
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_Appearance, "frmMain.ultraExplorerBar_Main.Appearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.Appearance = ultraExplorerBar_Main_Appearance;
                
                // Group appearances for the small and large view styles use separate keys, so each
                // size can be styled on its own.
                Infragistics.Win.Appearance ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BackColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BackColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.ForeColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BorderColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BorderColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance, "frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.Appearance = ultraExplorerBar_Main_GroupSettings_AppearancesSmallAppearance;
                
                Infragistics.Win.Appearance ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BackColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BackColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.ForeColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BorderColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BorderColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance, "frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.Appearance = ultraExplorerBar_Main_GroupSettings_AppearancesLargeAppearance;

                // Header appearances style the group header bar separately from the group body.
                Infragistics.Win.Appearance ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.ForeColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance, "frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.GroupSettings.AppearancesSmall.HeaderAppearance = ultraExplorerBar_Main_GroupSettings_AppearancesSmallHeaderAppearance;

                Infragistics.Win.Appearance ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.ForeColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor2", this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance, "frmMain.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.GroupSettings.AppearancesLarge.HeaderAppearance = ultraExplorerBar_Main_GroupSettings_AppearancesLargeHeaderAppearance;

                // Hot-track appearances apply while the mouse is over an item, matching the Cell
                // hot-track style set above.
                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.HotTrackAppearance = ultraExplorerBar_Main_ItemSettings_AppearancesSmallHotTrackAppearance;

                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.HotTrackAppearance = ultraExplorerBar_Main_ItemSettings_AppearancesLargeHotTrackAppearance;

                // Checked appearances style items in the checked state, again with separate small
                // and large keys.
                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.CheckedAppearance = ultraExplorerBar_Main_ItemSettings_AppearancesSmallCheckedAppearance;

                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.CheckedAppearance = ultraExplorerBar_Main_ItemSettings_AppearancesLargeCheckedAppearance;

                // Active appearances style the active item, again with separate small and large
                // keys.
                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.ActiveAppearance = ultraExplorerBar_Main_ItemSettings_AppearancesSmallActiveAppearance;

                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.ActiveAppearance = ultraExplorerBar_Main_ItemSettings_AppearancesLargeActiveAppearance;

                // Plain item appearance. Its BackColor key is also used by AddExplorerBarItem for
                // each new item and by Shutdown as the alternate flash colour.
                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance = ultraExplorerBar_Main_ItemSettings_AppearancesSmallAppearance;

                Infragistics.Win.Appearance ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance = new Infragistics.Win.Appearance();
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BackColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.ForeColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BorderColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BorderColor2", this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance, "frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance", _Variables.static_LayoutNamespace);
                this.ultraExplorerBar_Main.ItemSettings.AppearancesLarge.Appearance = ultraExplorerBar_Main_ItemSettings_AppearancesLargeAppearance;

                // Border style values are cast to UIElementBorderStyle, so a value stored under
                // this key must be of that enum type.
                this.ultraStatusBar_Main.BorderStyle = (UIElementBorderStyle)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.BorderStyle", this.ultraStatusBar_Main.BorderStyle, _Variables.static_LayoutNamespace);

                Infragistics.Win.Appearance ultraStatusBar_Main_Appearance = new Infragistics.Win.Appearance();
                ultraStatusBar_Main_Appearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.Appearance.BackColor", this.ultraStatusBar_Main.Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Appearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.Appearance.BackColor2", this.ultraStatusBar_Main.Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Appearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.Appearance.ForeColor", this.ultraStatusBar_Main.Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Appearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.Appearance.BorderColor", this.ultraStatusBar_Main.Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Appearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.Appearance.BorderColor2", this.ultraStatusBar_Main.Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraStatusBar_Main_Appearance, "frmMain.ultraStatusBar_Main.Appearance", _Variables.static_LayoutNamespace);
                this.ultraStatusBar_Main.Appearance = ultraStatusBar_Main_Appearance;

                // Automatic sizing fits the environment panel to its text.
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic;
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].BorderStyle = (UIElementBorderStyle)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelEnvironment.BorderStyle", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].BorderStyle, _Variables.static_LayoutNamespace);

                Infragistics.Win.Appearance ultraStatusBar_Main_Panels_PanelEnvironmentAppearance = new Infragistics.Win.Appearance();
                ultraStatusBar_Main_Panels_PanelEnvironmentAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelEnvironment.Appearance.BackColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelEnvironmentAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelEnvironment.Appearance.BackColor2", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelEnvironmentAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelEnvironment.Appearance.ForeColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelEnvironmentAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelEnvironment.Appearance.BorderColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelEnvironmentAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelEnvironment.Appearance.BorderColor2", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraStatusBar_Main_Panels_PanelEnvironmentAppearance, "frmMain.ultraStatusBar_Main.ultraStatusBar_PanelEnvironment.Appearance", _Variables.static_LayoutNamespace);
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Appearance = ultraStatusBar_Main_Panels_PanelEnvironmentAppearance;

                // The server panel is also fitted to its text.
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Automatic;
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].BorderStyle = (UIElementBorderStyle)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelServer.BorderStyle", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].BorderStyle, _Variables.static_LayoutNamespace);

                Infragistics.Win.Appearance ultraStatusBar_Main_Panels_PanelServerAppearance = new Infragistics.Win.Appearance();
                ultraStatusBar_Main_Panels_PanelServerAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelServer.Appearance.BackColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelServerAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelServer.Appearance.BackColor2", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelServerAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelServer.Appearance.ForeColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelServerAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelServer.Appearance.BorderColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelServerAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelServer.Appearance.BorderColor2", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraStatusBar_Main_Panels_PanelServerAppearance, "frmMain.ultraStatusBar_Main.ultraStatusBar_PanelServer.Appearance", _Variables.static_LayoutNamespace);
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Appearance = ultraStatusBar_Main_Panels_PanelServerAppearance;

                // Spring gives the window list panel all width the other panels leave over. Its
                // MDIList style comes from InitializeComponent.
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring;
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].BorderStyle = (UIElementBorderStyle)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelWindows.BorderStyle", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].BorderStyle, _Variables.static_LayoutNamespace);

                Infragistics.Win.Appearance ultraStatusBar_Main_Panels_PanelWindowsAppearance = new Infragistics.Win.Appearance();
                ultraStatusBar_Main_Panels_PanelWindowsAppearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelWindows.Appearance.BackColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].Appearance.BackColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelWindowsAppearance.BackColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelWindows.Appearance.BackColor2", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].Appearance.BackColor2, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelWindowsAppearance.ForeColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelWindows.Appearance.ForeColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].Appearance.ForeColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelWindowsAppearance.BorderColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelWindows.Appearance.BorderColor", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].Appearance.BorderColor, _Variables.static_LayoutNamespace);
                ultraStatusBar_Main_Panels_PanelWindowsAppearance.BorderColor2 = (Color)this.private_clsLayout.GetLayout("frmMain.ultraStatusBar_Main.ultraStatusBar_PanelWindows.Appearance.BorderColor2", this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].Appearance.BorderColor2, _Variables.static_LayoutNamespace);
                private_clsLayout.SetFont(ref ultraStatusBar_Main_Panels_PanelWindowsAppearance, "frmMain.ultraStatusBar_Main.ultraStatusBar_PanelWindows.Appearance", _Variables.static_LayoutNamespace);
                this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelWindows"].Appearance = ultraStatusBar_Main_Panels_PanelWindowsAppearance;

                // Chat is offered only while a user is logged in.
                if (users.data._Variables.current_clsUser != null)
                {
                    // SetLayout runs in Load and after each language switch, so the chat entry's
                    // visibility follows the login state at those moments.
                    this.ToolStripMenuItem_Chat.Visible = true;
                }
                else
                {
                    this.ToolStripMenuItem_Chat.Visible = false;
                }
            }
            catch (Exception ex)
            {
                // Errors during close come from controls already being torn down and are not
                // shown.
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
            }
        }

        /// <summary>
        /// Sets menu, module, title and status bar texts in the current language.
        /// </summary>
        public void SetTexts()
        {
            try
            {
                // context menu
                this.ToolStripMenuItem_AlignCascade.Text = private_clsLanguages.GetText("frmMain.SetTexts.ToolStripMenuItem_AlignCascade.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Align Cascade");
                this.ToolStripMenuItem_AlignHorizontal.Text = private_clsLanguages.GetText("frmMain.SetTexts.ToolStripMenuItem_AlignHorizontal.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Align Horizontal");
                this.ToolStripMenuItem_AlignVertical.Text = private_clsLanguages.GetText("frmMain.SetTexts.ToolStripMenuItem_AlignVertical.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Align Vertical");
                this.ToolStripMenuItem_ChangeUserContext.Text = private_clsLanguages.GetText("frmMain.SetTexts.ToolStripMenuItem_ChangeUserContext.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Change User Context");
                this.ToolStripMenuItem_SetLanguageTo.Text = private_clsLanguages.GetText("frmMain.SetTexts.toolStripMenuItem_SetLanguageTo.Text", bradavel.foundation._Variables.static_LanguageNamespace, "Set Language to");

                // Group and item texts are refreshed from each module, so they follow the module's
                // own language.
                foreach (windows.collections.PlugInInterfaceStandardItem _PlugInInterfaceStandardCollectionItem in _Variables.static_PlugInInterfaceStandardCollection)
                {
                    // For every module, every group is checked. When several modules share a group
                    // key, the group keeps the name from the last of them in the collection.
                    foreach (UltraExplorerBarGroup _Group in this.ultraExplorerBar_Main.Groups)
                    {
                        if (_Group.Key == _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInMainGroupKey)
                        {
                            _Group.Text = _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInMainGroupName;

                            foreach (UltraExplorerBarItem _UltraExplorerBarItem in _Group.Items)
                            {
                                // Item keys are module file paths, the same value CheckForPlugIns
                                // stores in input_PlugInKey.
                                if (_UltraExplorerBarItem.Key == _PlugInInterfaceStandardCollectionItem.PlugIn.input_PlugInKey)
                                {
                                    _UltraExplorerBarItem.Text = _PlugInInterfaceStandardCollectionItem.PlugIn.return_PlugInName;
                                }
                            }
                        }
                    }
                }

                // With no environment name, the title has no [ENV] prefix and the environment
                // panel is hidden.
                if (bradavel.foundation._Variables.current_Environment == "")
                {
                    // Without a data connection and user, the title shows the machine and Windows
                    // account instead of server and user.
                    if (data._Variables.current_clsData != null && users.data._Variables.current_clsUser != null)
                    {
                        // Example: product "App", version "2.1", server "SRV01", connection type
                        // "X" and user "u1" give "App Version 2.1 connected to SRV01 using 'X -
                        // u1" in the default language.
                        this.Text = bradavel.foundation._Variables.static_Product + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + bradavel.foundation._Variables.static_Version + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.ConnectedTo", bradavel.foundation._Variables.static_LanguageNamespace, "connected to") + " " + data._Variables.current_clsData.GetServer + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.Using", bradavel.foundation._Variables.static_LanguageNamespace, "using") + " '" + data._Variables.current_ConnectionType + " - " + users.data._Variables.current_clsUser.UserName;
                    }
                    else
                    {
                        this.Text = bradavel.foundation._Variables.static_Product + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + bradavel.foundation._Variables.static_Version + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.ConnectedTo", bradavel.foundation._Variables.static_LanguageNamespace, "connected to") + " " + Environment.MachineName + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.Using", bradavel.foundation._Variables.static_LanguageNamespace, "using") + " " + Environment.UserDomainName + "\\" + Environment.UserName;
                    }
                    // The text is cleared as well as hidden, so a later SetTexts with an
                    // environment shows only the new name.
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Text = "";
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Visible = false;
                }
                else
                {
                    if (data._Variables.current_clsData != null && users.data._Variables.current_clsUser != null)
                    {
                        // Same text with the environment in brackets first, for example "[TEST]
                        // App Version 2.1 ...".
                        this.Text = "[" + bradavel.foundation._Variables.current_Environment + "] " + bradavel.foundation._Variables.static_Product + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + bradavel.foundation._Variables.static_Version + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.ConnectedTo", bradavel.foundation._Variables.static_LanguageNamespace, "connected to") + " " + data._Variables.current_clsData.GetServer + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.Using", bradavel.foundation._Variables.static_LanguageNamespace, "using") + " '" + data._Variables.current_ConnectionType + " - " + users.data._Variables.current_clsUser.UserName;
                    }
                    else
                    {
                        this.Text = "[" + bradavel.foundation._Variables.current_Environment + "] " + bradavel.foundation._Variables.static_Product + " " + private_clsLanguages.GetText("global.Version", bradavel.foundation._Variables.static_LanguageNamespace, "Version") + " " + bradavel.foundation._Variables.static_Version + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.ConnectedTo", bradavel.foundation._Variables.static_LanguageNamespace, "connected to") + " " + Environment.MachineName + " " + private_clsLanguages.GetText("frmMain.SetfrmMainText.Using", bradavel.foundation._Variables.static_LanguageNamespace, "using") + " " + Environment.UserDomainName + "\\" + Environment.UserName;
                    }
                    // The environment panel shows the name, gets a localised tooltip and is made
                    // visible again.
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Text = bradavel.foundation._Variables.current_Environment;
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].ToolTipText = private_clsLanguages.GetText("global.Environment", bradavel.foundation._Variables.static_LanguageNamespace, "Environment");
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Visible = true;
                }

                // With no data object, the server panel is hidden.
                if (data._Variables.current_clsData != null)
                {
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Text = data._Variables.current_clsData.GetServer;
                    // The tooltip names the panel's meaning in the current language.
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].ToolTipText = private_clsLanguages.GetText("global.Server", bradavel.foundation._Variables.static_LanguageNamespace, "Server");
                }
                else
                {
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Visible = false;
                }

                // set misc status bar text
                if (bradavel.foundation._Variables.current_IsTestApplication)
                {
                    // The test marker is a fixed 150-pixel red panel with bold white text,
                    // reapplied on every SetTexts call.
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.BackColor = Color.Red;
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.ForeColor = Color.White;
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.FontData.Bold = DefaultableBoolean.True;
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Width = 150;
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Text = "!! " + private_clsLanguages.GetText("frmMain.SetfrmMainText.IsTestApplication", bradavel.foundation._Variables.static_LanguageNamespace, "TEST VERSION") + " !!";
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].ToolTipText = private_clsLanguages.GetText("global.Misc", bradavel.foundation._Variables.static_LanguageNamespace, "Misc");
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Visible = true;
                }
                else
                {
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Text = "";
                    // Width 0 and Visible false remove the Misc panel from view. Shutdown later
                    // reuses it for its countdown.
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Width = 0;
                    this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Visible = false;
                }

                // Caption of the navigation pane, which shows only when SetLayout turns captions
                // on.
                this.ultraDockManager_Main.DockAreas["Navigation"].Panes[0].Text = private_clsLanguages.GetText("global.Navigation", bradavel.foundation._Variables.static_LanguageNamespace, "Navigation");
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
            }
        }
        /// <summary>
        /// Restores the saved navigation width. An empty setting leaves the designer width.
        /// </summary>
        protected void ApplySettings()
        {
            try
            {
                // GetSetting returns an object, and its text decides whether a width was saved.
                // The key matches the one SaveSettings writes.
                if (this.private_clsSettings.GetSetting("string", this.Name + "." + this.ultraDockManager_Main.ToString() + ".Navigation.Width").ToString() != "")
                {
                    // A fresh Size is built, so the dock area gets both values in one assignment.
                    System.Drawing.Size Size = new System.Drawing.Size();
                    // Height is kept from the dock area, and only the width comes from the
                    // setting. Example: a stored "220" sets the width to 220.
                    Size.Height = this.ultraDockManager_Main.DockAreas["Navigation"].Size.Height;
                    // The stored text is parsed with Convert.ToInt16, so a value above 32767 or
                    // non-numeric throws and is reported.
                    Size.Width = (int)Convert.ToInt16(private_clsSettings.GetSetting("string", this.Name + "." + this.ultraDockManager_Main.ToString() + ".Navigation.Width"));
                    this.ultraDockManager_Main.DockAreas["Navigation"].Size = Size;
                }
            }
            catch (Exception ex)
            {
                // A bad stored width is reported, and the designer width stays.
                clsMessaging.ShowError(ex, this);
            }
        }
        /// <summary>
        /// The key joins the form name, the dock manager's ToString and ".Navigation.Width", and
        /// ApplySettings reads the same key.
        /// </summary>
        protected void SaveSettings()
        {
            try
            {
                // Width is written as decimal text, for example "148" for the designer width, and
                // ApplySettings parses it back with Convert.ToInt16.
                private_clsSettings.SetSetting("string", this.Name + "." + this.ultraDockManager_Main.ToString() + ".Navigation.Width", this.ultraDockManager_Main.DockAreas["Navigation"].Size.Width.ToString());
            }
            catch (Exception ex)
            {
                clsMessaging.ShowError(ex, this);
            }
        }

        /// <summary>
        /// Rewrites the MDI client's Win32 border styles. Fixed3D uses the client edge, FixedSingle
        /// the plain border, and None clears both.
        /// </summary>
        private void SetMDIBorderStyle(MdiClient _MdiClient, BorderStyle _BorderStyle)
        {
            try
            {
                // Both style words are read first, so the switch changes only the border bits and
                // the rest is written back unchanged.
                int formStyle = GetWindowLong(_MdiClient.Handle, GWL_STYLE);
                int formExStyle = GetWindowLong(_MdiClient.Handle, GWL_EXSTYLE);

                // BorderStyle has exactly these three values, so every call sets one of the
                // combinations.
                switch (_BorderStyle)
                {
                    case System.Windows.Forms.BorderStyle.Fixed3D:
                        formExStyle |= WS_EX_CLIENTEDGE;
                        // Clearing uses AND with the inverted mask: ~0x00800000 keeps every bit
                        // except WS_BORDER.
                        formStyle &= ~WS_BORDER;
                        break;

                    case System.Windows.Forms.BorderStyle.FixedSingle:
                        formExStyle &= ~WS_EX_CLIENTEDGE;
                        formStyle |= WS_BORDER;
                        break;

                    case System.Windows.Forms.BorderStyle.None:
                        formStyle &= ~WS_BORDER;
                        formExStyle &= ~WS_EX_CLIENTEDGE;
                        break;
                }

                // SetWindowLong alone does not redraw the frame. SetWindowPos with
                // SWP_FRAMECHANGED, without moving, sizing or activating, makes the new border
                // show.
                SetWindowLong(_MdiClient.Handle, GWL_STYLE, formStyle);
                SetWindowLong(_MdiClient.Handle, GWL_EXSTYLE, formExStyle);
                SetWindowPos(_MdiClient.Handle, IntPtr.Zero, 0, 0, 0, 0, SWP_NOACTIVATE | SWP_NOMOVE | SWP_NOSIZE | SWP_NOZORDER | SWP_NOOWNERZORDER | SWP_FRAMECHANGED);
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
            }
        }

        /// <summary>
        /// Adds one module entry under its main group, creating the group on first use. The item
        /// key is the module's file path.
        /// </summary>
        public void AddExplorerBarItem(string _PlugInParentName, string _PlugInParentKey, string _PlugInMainGroupName, string _PlugInMainGroupKey, string _PlugInName, string _PlugInKey, string _PlugInShortcut, Bitmap _PlugInImage)
        {
            try
            {
                // Becomes true when a group with the given key already exists.
                bool _Contains = false;
                // All four of group name, group key, item name and item key must be non-empty;
                // otherwise the call adds nothing.
                if (_PlugInMainGroupName != "" && _PlugInMainGroupKey != "" && _PlugInName != "" && _PlugInKey != "")
                {
                    // Groups are looked up by key first, so a second module with the same group
                    // key joins the existing group instead of creating another.
                    foreach (UltraExplorerBarGroup _Group in this.ultraExplorerBar_Main.Groups)
                    {
                        // Keys are compared with ==, so group keys are case-sensitive here.
                        if (this.ultraExplorerBar_Main.Groups[_Group.Index].Key == _PlugInMainGroupKey)
                        {
                            _Contains = true;
                        }
                    }

                    if (!_Contains)
                    {
                        // Groups are keyed by the module's group key, so modules sharing a key
                        // share one group.
                        this.ultraExplorerBar_Main.Groups.Add(_PlugInMainGroupKey, _PlugInMainGroupName);
                    }
                    if (_PlugInParentKey == "")
                    {
                        // Adding an item key that already exists in the group throws, and the
                        // error is shown unless the form is closing.
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items.Add(_PlugInKey, _PlugInName);
                        // Both large and small item back colours use the small item appearance
                        // key, so the back colour is the same in either view.
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].Settings.AppearancesLarge.Appearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace);
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].Settings.AppearancesSmall.Appearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace);
                        // A shortcut is shown in brackets in the tooltip, for example "Orders
                        // (CTRL+O)".
                        if (_PlugInShortcut != "")
                        {
                            this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].ToolTipText = _PlugInName + " (" + _PlugInShortcut + ")";
                        }
                        else
                        {
                            this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].ToolTipText = _PlugInName;
                        }
                    }
                    else
                    {
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items.Add(_PlugInKey, _PlugInName);
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].Settings.AppearancesLarge.Appearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace);
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].Settings.AppearancesSmall.Appearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor", this.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor, _Variables.static_LayoutNamespace);
                        if (_PlugInShortcut != "")
                        {
                            this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].ToolTipText = _PlugInName + " (" + _PlugInShortcut + ")";
                        }
                        else
                        {
                            this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].ToolTipText = _PlugInName;
                        }
                    }

                    // An image is set for both small and large views so the icon shows in either
                    // mode.
                    if (_PlugInImage != null)
                    {
                        // The same Bitmap object is used for both sizes.
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].Settings.AppearancesSmall.Appearance.Image = _PlugInImage;
                        this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].Settings.AppearancesLarge.Appearance.Image = _PlugInImage;
                        if (_PlugInShortcut != "")
                        {
                            this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].ToolTipText = _PlugInName + " (" + _PlugInShortcut + ")";
                        }
                        else
                        {
                            this.ultraExplorerBar_Main.Groups[_PlugInMainGroupKey].Items[_PlugInKey].ToolTipText = _PlugInName;
                        }
                    }

                    // Repaints the bar so the new item shows at once.
                    this.ultraExplorerBar_Main.Refresh();
                }
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
            }
        }

        /// <summary>
        /// Runs once a second on a timer thread. It counts _ShutdownSequenz down from 60, so the
        /// first tick shows 59 and the sixtieth tick, at 0, closes the form on the UI thread.
        /// </summary>
        private void Shutdown(object sender, System.Timers.ElapsedEventArgs eArgs)
        {
            try
            {
                // This is set before the guard, so FormClosing logs off with the shutdown text
                // even when a tick is skipped.
                this._IsAutoShutdown = true;

                // Timer ticks can overlap when one takes longer than the interval. The static flag
                // lets only one tick change the countdown and the panels at a time.
                if (!frmMain._ShutdownIsRunning)
                {
                    // Set inside the guard, so a tick arriving meanwhile skips the whole block.
                    frmMain._ShutdownIsRunning = true;
                    // This stops errors from being shown while the app is shutting down.
                    static_FormIsClosing = true;

                    if (this._ShutdownSequenz == 0)
                    {
                        // Close and Dispose must run on the UI thread, so they are queued with
                        // BeginInvoke and not called from the timer thread.
                        this.BeginInvoke((MethodInvoker)delegate
                        {
                            // Close raises FormClosing, which saves settings, logs off with the
                            // countdown title and ends the application context.
                            this.Close();
                            // Dispose follows Close in the same queued call, and both run on the
                            // UI thread after the tick returns.
                            this.Dispose();
                        });
                    }
                    else
                    {
                        // The decrement happens before the text is built, so the panel shows the
                        // value left after this tick.
                        this._ShutdownSequenz--;
                        // The environment and server panels stay hidden for the rest of the
                        // countdown.
                        this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelEnvironment"].Visible = false;
                        this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelServer"].Visible = false;
                        this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Visible = true;
                        // The misc panel takes the full window width and the other panels are
                        // hidden, so the countdown message is the only thing in the status bar.
                        this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Width = this.Width;
                        // The panel has no border, so the banner reads as one bar.
                        this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].BorderStyle = Infragistics.Win.UIElementBorderStyle.None;

                        // With no reason from CheckLogin, the generic "Locked" text is shown.
                        if (this._ShutdownMessage == "") { this._ShutdownMessage = private_clsLanguages.GetText("global.Locked", bradavel.foundation._Variables.static_LanguageNamespace, "Locked"); }
                        // Example: product "App", 59 seconds and reason "Locked" give "App will
                        // shutdown in 59 seconds ! No Permission: Locked" in the default language.
                        this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Text = bradavel.foundation._Variables.static_Product + " " + this.private_clsLanguages.GetText("frmMain.Shutdown.label_Info.Text.Part1", bradavel.foundation._Variables.static_LanguageNamespace, "will shutdown in") + " " + this._ShutdownSequenz.ToString() + " " + this.private_clsLanguages.GetText("frmMain.Shutdown.label_Info.Text.Part2", bradavel.foundation._Variables.static_LanguageNamespace, "seconds ! No Permission:") + " " + this._ShutdownMessage;
                        // The title repeats the countdown text. FormClosing passes this.Text to
                        // SetLogoff, so the last message shown is what gets recorded.
                        this.Text = this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Text;
                        // Horizontal gradient from BackColor to BackColor2, which is set to the
                        // form's back colour.
                        this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.BackGradientStyle = GradientStyle.Horizontal;
                        // Each tick swaps between red/white and the layout colour/black, so the
                        // panel flashes once a second.
                        if (this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.BackColor != Color.Red)
                        {
                            this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.BackColor = Color.Red;
                            this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.BackColor2 = this.BackColor;
                            this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.ForeColor = Color.White;
                        }
                        else
                        {
                            // Yellow is the fallback when the layout defines no item back colour.
                            this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.BackColor = (Color)this.private_clsLayout.GetLayout("frmMain.ultraExplorerBar_Main.ItemSettings.AppearancesSmall.Appearance.BackColor", Color.Yellow, _Variables.static_LayoutNamespace);
                            this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.BackColor2 = this.BackColor;
                            this.ultraStatusBar_Main.Panels["ultraStatusBar_PanelMisc"].Appearance.ForeColor = Color.Black;
                        }

                        // Repaints the status bar at once from the timer thread.
                        this.ultraStatusBar_Main.Refresh();
                    }

                    // The flag is cleared on the normal path here and on the error path in the
                    // catch, so an exception does not block later ticks.
                    frmMain._ShutdownIsRunning = false;
                }
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
                frmMain._ShutdownIsRunning = false;
            }
        }

        /// <summary>
        /// Called on the BelowNormal worker thread at each plug-in interval. The scan itself builds
        /// controls, so it is posted to the UI thread.
        /// </summary>
        private void InitializeCheckForPlugIns()
        {
            try
            {
                // Before the handle exists or after disposal, BeginInvoke would throw, so that
                // tick is skipped.
                if (this.IsHandleCreated && !this.IsDisposed)
                {
                    // BeginInvoke returns at once, so the worker thread does not wait for the
                    // scan. The scan then runs on the UI thread, where _CheckForPlugInsIsRunning
                    // is checked.
                    this.BeginInvoke((MethodInvoker)delegate
                    {
                        CheckForPlugIns();
                    });
                }
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
            }
        }
        /// <summary>
        /// Scans the plug-in folder on the UI thread and loads each file not seen before. For each,
        /// it creates the start object, hands it paths, culture, connection and this form, adds it
        /// to the module collection and, where permitted, to the explorer bar. Files already in
        /// static_PlugIns are skipped, so repeated scans only add new files.
        /// </summary>
        private void CheckForPlugIns()
        {
            try
            {
                // A scan still running blocks another one started by a timer tick or a context
                // switch.
                if (_CheckForPlugInsIsRunning) { return; }
                _CheckForPlugInsIsRunning = true;

                // A missing plug-in folder is created, so GetFiles below does not throw on a fresh
                // install.
                if (!System.IO.Directory.Exists(bradavel.foundation._Variables.static_PlugInDirectory))
                {
                    System.IO.Directory.CreateDirectory(bradavel.foundation._Variables.static_PlugInDirectory);
                }

                // GetFiles with a search pattern returns the full paths of files in the top folder
                // only, and subfolders are not searched.
                string[] tmp_Files = System.IO.Directory.GetFiles(bradavel.foundation._Variables.static_PlugInDirectory, bradavel.foundation._Variables.static_PlugInFileSearch);
                foreach (string tmp_FileString in tmp_Files)
                {
                    // Any failure for a single file, whether in loading, creating or setting up,
                    // is swallowed by the empty catch below, and the scan moves on to the next
                    // file.
                    try
                    {
                        System.IO.FileInfo tmp_FileInfo = new System.IO.FileInfo(tmp_FileString);

                        // static_PlugIns is keyed by file name, so each file is loaded once per
                        // session or context. Later interval scans only pick up new files.
                        if (!bradavel.foundation._Variables.static_PlugIns.ContainsKey(tmp_FileInfo.Name))
                        {
                            // The name is recorded before loading. A file that fails to load stays
                            // recorded and is not retried until the list is cleared on context
                            // switch.
                            bradavel.foundation._Variables.static_PlugIns.Add(tmp_FileInfo.Name, tmp_FileInfo.FullName);

                            // LoadFrom loads the assembly into the AppDomain running the scan, and
                            // the start object below is created there.
                            Assembly _Assembly = Assembly.LoadFrom(tmp_FileString);
                            // The start class name is the file name without extension plus
                            // static_InterfaceStartClass. A file without that class yields null
                            // and fails the cast, and the file is skipped.
                            object _AssemblyObject = _Assembly.CreateInstance(tmp_FileInfo.Name.Substring(0, tmp_FileInfo.Name.Length - tmp_FileInfo.Extension.Length).ToString() + bradavel.foundation._Variables.static_InterfaceStartClass);
                            // CreateInstance needs the full type name, so the file name must equal
                            // the type's namespace-qualified prefix. For "bradavel.orders.dll" the
                            // name is "bradavel.orders" plus static_InterfaceStartClass.
                            interfaces.clsPlugInInterfaceStandard _PlugInInterfaceStandard = (interfaces.clsPlugInInterfaceStandard)_AssemblyObject;
                            // The module learns where the host and its own file live, and under
                            // which key, from these values.
                            _PlugInInterfaceStandard.input_ApplicationPath = bradavel.foundation._Variables.static_ExecutablePath;
                            _PlugInInterfaceStandard.input_PlugInPath = bradavel.foundation._Variables.static_PlugInDirectory;
                            _PlugInInterfaceStandard.input_PlugInFileName = tmp_FileInfo.Name;
                            _PlugInInterfaceStandard.input_PlugInFileNamePath = tmp_FileInfo.FullName;
                            // The module key is the full file path. Explorer items and PathFile
                            // use the same path, which is how a click finds its module.
                            _PlugInInterfaceStandard.input_PlugInKey = tmp_FileString;
                            // The module's database is set only when the user data layer names
                            // one. Otherwise the module keeps its own value.
                            if (bradavel.users.data._Variables.static_Database != "") { _PlugInInterfaceStandard.input_PlugInDatabase = bradavel.users.data._Variables.static_Database; }
                            _PlugInInterfaceStandard.input_ConnectionType = data._Variables.current_ConnectionType;
                            // Standalone modules get no data object. Others get their own
                            // connection built from the current one.
                            if (!_PlugInInterfaceStandard.return_IsStandalone)
                            {
                                // A named server is always passed on. With no server name, only
                                // the embedded SQL type keeps the credentials; any other type gets
                                // an empty clsData.
                                if (data._Variables.current_clsData.GetServer != "")
                                {
                                    // Each module gets its own clsData with the connection type,
                                    // server, user database and credentials of the current
                                    // connection.
                                    _PlugInInterfaceStandard.input_clsData = new global::bradavel.data.clsData(data._Variables.current_clsData.return_ConnectionType, data._Variables.current_clsData.GetServer, bradavel.users.data._Variables.static_Database, data._Variables.current_clsData.GetUsername, data._Variables.current_clsData.GetPassword);
                                }
                                else
                                {
                                    if (data._Variables.current_clsData.return_ConnectionType == clsEnums.ConnectionTypes.MSSqlEmbedded)
                                    {
                                        _PlugInInterfaceStandard.input_clsData = new global::bradavel.data.clsData(data._Variables.current_clsData.return_ConnectionType, data._Variables.current_clsData.GetServer, bradavel.users.data._Variables.static_Database, data._Variables.current_clsData.GetUsername, data._Variables.current_clsData.GetPassword);
                                    }
                                    else
                                    {
                                        // Parameterless clsData for other connection types that
                                        // have no server name.
                                        _PlugInInterfaceStandard.input_clsData = new global::bradavel.data.clsData();
                                    }
                                }
                            }
                            // Host name and the culture at scan time. A later language switch does
                            // not change what was passed here.
                            _PlugInInterfaceStandard.input_PlugInHostApplication = bradavel.foundation._Variables.static_Product;
                            _PlugInInterfaceStandard.input_PlugInCulture = bradavel.languages.foundation._Variables.static_currentCulture;
                            // Modules open their windows as children of this form.
                            _PlugInInterfaceStandard.input_MDIContainer = this;

                            // The module is listed even when the user may not see it, so shortcuts
                            // still search it. The menu item is added only after the permission
                            // check.
                            _Variables.static_PlugInInterfaceStandardCollection.Add(new bradavel.windows.collections.PlugInInterfaceStandardItem(_PlugInInterfaceStandard, tmp_FileString, _PlugInInterfaceStandard.return_PlugInLoadInAppDomain, tmp_FileInfo.Name, tmp_FileInfo.Extension));

                            // Permission checks use the module's file name, for example
                            // "orders.dll", as the permission key.
                            if (!_PlugInInterfaceStandard.return_IsStandalone)
                            {
                                // For non-standalone modules current_clsUser is used without a
                                // null check while permissions are checked.
                                if (!bradavel.foundation._Variables.static_CheckPlugInPermission || bradavel.users.data._Variables.current_clsUser.CheckPermission("PlugIn", tmp_FileInfo.Name))
                                {
                                    // The file path is passed as the item key, which ties the
                                    // explorer item to PathFile and input_PlugInKey.
                                    this.AddExplorerBarItem(_PlugInInterfaceStandard.return_PlugInParentName, _PlugInInterfaceStandard.return_PlugInParentKey, _PlugInInterfaceStandard.return_PlugInMainGroupName, _PlugInInterfaceStandard.return_PlugInMainGroupKey, _PlugInInterfaceStandard.return_PlugInName, tmp_FileString, _PlugInInterfaceStandard.return_PlugInShortcut, _PlugInInterfaceStandard.return_PlugInImage);
                                }
                            }
                            else
                            {
                                // Standalone modules are shown to everyone when no user is logged
                                // in; with a user, the same permission rule applies.
                                if (users.data._Variables.current_clsUser != null)
                                {
                                    if (!bradavel.foundation._Variables.static_CheckPlugInPermission || bradavel.users.data._Variables.current_clsUser.CheckPermission("PlugIn", tmp_FileInfo.Name))
                                    {
                                        this.AddExplorerBarItem(_PlugInInterfaceStandard.return_PlugInParentName, _PlugInInterfaceStandard.return_PlugInParentKey, _PlugInInterfaceStandard.return_PlugInMainGroupName, _PlugInInterfaceStandard.return_PlugInMainGroupKey, _PlugInInterfaceStandard.return_PlugInName, tmp_FileString, _PlugInInterfaceStandard.return_PlugInShortcut, _PlugInInterfaceStandard.return_PlugInImage);
                                    }
                                }
                                else
                                {
                                    // Shown without a permission check while nobody is logged in.
                                    this.AddExplorerBarItem(_PlugInInterfaceStandard.return_PlugInParentName, _PlugInInterfaceStandard.return_PlugInParentKey, _PlugInInterfaceStandard.return_PlugInMainGroupName, _PlugInInterfaceStandard.return_PlugInMainGroupKey, _PlugInInterfaceStandard.return_PlugInName, tmp_FileString, _PlugInInterfaceStandard.return_PlugInShortcut, _PlugInInterfaceStandard.return_PlugInImage);
                                }
                            }
                        }
                    }
                    catch
                    {
                    }
                }
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
            }

            // This is outside the try, so the guard is released even after an error.
            _CheckForPlugInsIsRunning = false;
        }

        /// <summary>
        /// Runs on the interaction worker thread. For a logged-in user, it checks the login and the
        /// online lock, and a failed check marks the form as closing and starts a one-second timer
        /// that drives Shutdown.
        /// </summary>
        private void CheckForInteraction()
        {
            try
            {
                // With no logged-in user there is nothing to check, and the running flag is left
                // unchanged.
                if (users.data._Variables.current_clsUser == null) { return; }
                // The static flag keeps a slow login check from overlapping with the next interval
                // tick.
                if (!frmMain._InteractionThreadIsRunning)
                {
                    frmMain._InteractionThreadIsRunning = true;

                    // The check is skipped before the window handle exists or after disposal,
                    // because the shutdown path updates this form's controls.
                    if (this.IsHandleCreated && !this.IsDisposed)
                    {
                        // When the login check fails or the account is locked online, a one-second
                        // timer starts the countdown in Shutdown and the method returns. It
                        // returns without clearing _InteractionThreadIsRunning, so every later
                        // interaction tick is skipped once the shutdown has begun.
                        if (!users.data._Variables.current_clsUser.CheckLogin(out this._ShutdownMessage) || users.data._Variables.current_clsUser.CheckOnlineIsLocked())
                        {
                            // From here on, error dialogs are suppressed.
                            static_FormIsClosing = true;
                            // Shutdown runs on the System.Timers thread and sets status bar panels
                            // and the form text directly, so the cross-thread call check is turned
                            // off before the timer starts.
                            CheckForIllegalCrossThreadCalls = false;
                            System.Timers.Timer _Timer = new System.Timers.Timer();
                            // The interval is in milliseconds, so Shutdown runs about once a
                            // second.
                            _Timer.Interval = 1000;
                            // Setting Enabled to true already starts the timer, and Start does the
                            // same.
                            _Timer.Enabled = true;
                            _Timer.Start();

                            // The handler is attached after Start. The first Elapsed comes after
                            // 1000 ms, so the first tick is not missed.
                            _Timer.Elapsed += new System.Timers.ElapsedEventHandler(Shutdown);
                            return;
                        }
                    }

                    // Cleared only when the check passed, so the next tick checks again.
                    frmMain._InteractionThreadIsRunning = false;
                }
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
                // Cleared on error, so the next interval retries the check.
                frmMain._InteractionThreadIsRunning = false;
            }
        }
        /// <summary>
        /// Runs on the chat worker thread. It asks the chat store for an unread message for the
        /// current user and, if one exists and no chat window is open, opens the chat for its
        /// sender on the UI thread.
        /// </summary>
        private void CheckForChat()
        {
            try
            {
                // Without a user or data connection there is no inbox to read.
                if (users.data._Variables.current_clsUser == null || bradavel.data._Variables.current_clsData == null) { return; }
                // Returns without touching the flag while an earlier check is still running.
                if (frmMain._ChatThreadIsRunning) { return; }
                // Set after the null checks, so ticks without a user or connection never take the
                // guard.
                frmMain._ChatThreadIsRunning = true;

                // While the chat window is open, unread messages are not turned into a new window.
                if (!bradavel.users.foundation._Variables.static_ChatIsOpen)
                {
                    // UnreadMessage returns the sender's user ID, and 0 means none.
                    int _MessageUserID_FROM = new users.data.clsChat(bradavel.data._Variables.current_clsData).UnreadMessage(users.data._Variables.current_clsUser.UserID);
                    if (_MessageUserID_FROM != 0)
                    {
                        // The chat form must be created on the UI thread, so this waits with
                        // Invoke until it is shown.
                        this.Invoke((MethodInvoker)delegate
                        {
                            // The sender ID is passed as sender with a null EventArgs. The click
                            // handler uses the null to open the chat for that user.
                            this.ToolStripMenuItem_Chat_Click(_MessageUserID_FROM, null);
                        });
                    }
                }
                // Invoke waits until the chat window has been opened, so this is cleared only
                // after it is shown, and the next tick cannot open a second window for the same
                // message.
                frmMain._ChatThreadIsRunning = false;
            }
            catch (Exception ex)
            {
                if (!static_FormIsClosing)
                {
                    clsMessaging.ShowError(ex, this);
                }
                frmMain._ChatThreadIsRunning = false;
            }
        }

        /// <summary>
        /// Standard designer Dispose. Components created in InitializeComponent are released with
        /// the form, and then the base class disposes the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components holds the dock manager, the context menu and the tooltip, which were
            // registered in it in InitializeComponent.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer code that builds all controls. Several values here are used as string keys
        /// elsewhere: the dock area key "Navigation", the status panel keys Misc, Environment,
        /// Server and Windows, and the menu item name "ToolStripMenuItem_SetLanguageTo". Changing
        /// them breaks those lookups. It also sets IsMdiContainer and KeyPreview and wires every
        /// form event handler.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinDock.DockAreaPane dockAreaPane1 = new Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, new System.Guid("65bdc952-513f-43b2-bb99-6c80533ba973"));
            Infragistics.Win.UltraWinDock.DockableControlPane dockableControlPane1 = new Infragistics.Win.UltraWinDock.DockableControlPane(new System.Guid("27629e9f-4c8d-4a41-9490-12a8274ea724"), new System.Guid("00000000-0000-0000-0000-000000000000"), -1, new System.Guid("65bdc952-513f-43b2-bb99-6c80533ba973"), -1);
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel1 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel2 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel3 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            Infragistics.Win.UltraWinStatusBar.UltraStatusPanel ultraStatusPanel4 = new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel();
            this.ultraExplorerBar_Main = new Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar();
            this.ultraDockManager_Main = new Infragistics.Win.UltraWinDock.UltraDockManager(this.components);
            this._frmBaseUnpinnedTabAreaLeft = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmBaseUnpinnedTabAreaRight = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmBaseUnpinnedTabAreaTop = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmBaseUnpinnedTabAreaBottom = new Infragistics.Win.UltraWinDock.UnpinnedTabArea();
            this._frmBaseAutoHideControl = new Infragistics.Win.UltraWinDock.AutoHideControl();
            this.ultraStatusBar_Main = new Infragistics.Win.UltraWinStatusBar.UltraStatusBar();
            this.windowDockingArea1 = new Infragistics.Win.UltraWinDock.WindowDockingArea();
            this.dockableWindow1 = new Infragistics.Win.UltraWinDock.DockableWindow();
            this.contextMenuStrip_Main = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ToolStripMenuItem_AlignCascade = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_AlignHorizontal = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_AlignVertical = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Line1 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem_ChangeUserContext = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_SetLanguageTo = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Chat = new System.Windows.Forms.ToolStripMenuItem();
            this.toolTip_Main = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraExplorerBar_Main)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager_Main)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraStatusBar_Main)).BeginInit();
            this.windowDockingArea1.SuspendLayout();
            this.dockableWindow1.SuspendLayout();
            this.contextMenuStrip_Main.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraExplorerBar_Main
            // 
            this.ultraExplorerBar_Main.Location = new System.Drawing.Point(0, 18);
            this.ultraExplorerBar_Main.Name = "ultraExplorerBar_Main";
            this.ultraExplorerBar_Main.Size = new System.Drawing.Size(148, 430);
            this.ultraExplorerBar_Main.TabIndex = 9;
            this.ultraExplorerBar_Main.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ultraExplorerBar_Main_MouseDown);
            // 
            // ultraDockManager_Main
            // 
            this.ultraDockManager_Main.CompressUnpinnedTabs = false;
            dockAreaPane1.Key = "Navigation";
            dockableControlPane1.Control = this.ultraExplorerBar_Main;
            dockableControlPane1.OriginalControlBounds = new System.Drawing.Rectangle(34, 216, 175, 230);
            dockableControlPane1.Size = new System.Drawing.Size(100, 100);
            dockableControlPane1.Text = "ultraExplorerBar_Main";
            dockAreaPane1.Panes.AddRange(new Infragistics.Win.UltraWinDock.DockablePaneBase[] {
            dockableControlPane1});
            dockAreaPane1.Size = new System.Drawing.Size(148, 448);
            this.ultraDockManager_Main.DockAreas.AddRange(new Infragistics.Win.UltraWinDock.DockAreaPane[] {
            dockAreaPane1});
            this.ultraDockManager_Main.HostControl = this;
            // 
            // _frmBaseUnpinnedTabAreaLeft
            // 
            this._frmBaseUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left;
            this._frmBaseUnpinnedTabAreaLeft.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this._frmBaseUnpinnedTabAreaLeft.Location = new System.Drawing.Point(0, 0);
            this._frmBaseUnpinnedTabAreaLeft.Name = "_frmBaseUnpinnedTabAreaLeft";
            this._frmBaseUnpinnedTabAreaLeft.Owner = this.ultraDockManager_Main;
            this._frmBaseUnpinnedTabAreaLeft.Size = new System.Drawing.Size(0, 448);
            this._frmBaseUnpinnedTabAreaLeft.TabIndex = 3;
            // 
            // _frmBaseUnpinnedTabAreaRight
            // 
            this._frmBaseUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right;
            this._frmBaseUnpinnedTabAreaRight.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this._frmBaseUnpinnedTabAreaRight.Location = new System.Drawing.Point(802, 0);
            this._frmBaseUnpinnedTabAreaRight.Name = "_frmBaseUnpinnedTabAreaRight";
            this._frmBaseUnpinnedTabAreaRight.Owner = this.ultraDockManager_Main;
            this._frmBaseUnpinnedTabAreaRight.Size = new System.Drawing.Size(0, 448);
            this._frmBaseUnpinnedTabAreaRight.TabIndex = 4;
            // 
            // _frmBaseUnpinnedTabAreaTop
            // 
            this._frmBaseUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top;
            this._frmBaseUnpinnedTabAreaTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this._frmBaseUnpinnedTabAreaTop.Location = new System.Drawing.Point(0, 0);
            this._frmBaseUnpinnedTabAreaTop.Name = "_frmBaseUnpinnedTabAreaTop";
            this._frmBaseUnpinnedTabAreaTop.Owner = this.ultraDockManager_Main;
            this._frmBaseUnpinnedTabAreaTop.Size = new System.Drawing.Size(802, 0);
            this._frmBaseUnpinnedTabAreaTop.TabIndex = 5;
            // 
            // _frmBaseUnpinnedTabAreaBottom
            // 
            this._frmBaseUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this._frmBaseUnpinnedTabAreaBottom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this._frmBaseUnpinnedTabAreaBottom.Location = new System.Drawing.Point(0, 448);
            this._frmBaseUnpinnedTabAreaBottom.Name = "_frmBaseUnpinnedTabAreaBottom";
            this._frmBaseUnpinnedTabAreaBottom.Owner = this.ultraDockManager_Main;
            this._frmBaseUnpinnedTabAreaBottom.Size = new System.Drawing.Size(802, 0);
            this._frmBaseUnpinnedTabAreaBottom.TabIndex = 6;
            // 
            // _frmBaseAutoHideControl
            // 
            this._frmBaseAutoHideControl.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this._frmBaseAutoHideControl.Location = new System.Drawing.Point(0, 0);
            this._frmBaseAutoHideControl.Name = "_frmBaseAutoHideControl";
            this._frmBaseAutoHideControl.Owner = this.ultraDockManager_Main;
            this._frmBaseAutoHideControl.Size = new System.Drawing.Size(0, 0);
            this._frmBaseAutoHideControl.TabIndex = 7;
            // 
            // ultraStatusBar_Main
            // 
            this.ultraStatusBar_Main.Location = new System.Drawing.Point(0, 448);
            this.ultraStatusBar_Main.Name = "ultraStatusBar_Main";
            ultraStatusPanel1.Key = "ultraStatusBar_PanelMisc";
            ultraStatusPanel2.Key = "ultraStatusBar_PanelEnvironment";
            ultraStatusPanel3.Key = "ultraStatusBar_PanelServer";
            ultraStatusPanel4.Key = "ultraStatusBar_PanelWindows";
            ultraStatusPanel4.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring;
            ultraStatusPanel4.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.MDIList;
            this.ultraStatusBar_Main.Panels.AddRange(new Infragistics.Win.UltraWinStatusBar.UltraStatusPanel[] {
            ultraStatusPanel1,
            ultraStatusPanel2,
            ultraStatusPanel3,
            ultraStatusPanel4});
            this.ultraStatusBar_Main.Size = new System.Drawing.Size(802, 23);
            this.ultraStatusBar_Main.TabIndex = 8;
            this.ultraStatusBar_Main.Text = "ultraStatusBar1";
            // 
            // windowDockingArea1
            // 
            this.windowDockingArea1.Controls.Add(this.dockableWindow1);
            this.windowDockingArea1.Dock = System.Windows.Forms.DockStyle.Left;
            this.windowDockingArea1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.windowDockingArea1.Location = new System.Drawing.Point(0, 0);
            this.windowDockingArea1.Name = "windowDockingArea1";
            this.windowDockingArea1.Owner = this.ultraDockManager_Main;
            this.windowDockingArea1.Size = new System.Drawing.Size(153, 448);
            this.windowDockingArea1.TabIndex = 10;
            // 
            // dockableWindow1
            // 
            this.dockableWindow1.Controls.Add(this.ultraExplorerBar_Main);
            this.dockableWindow1.Location = new System.Drawing.Point(0, 0);
            this.dockableWindow1.Name = "dockableWindow1";
            this.dockableWindow1.Owner = this.ultraDockManager_Main;
            this.dockableWindow1.Size = new System.Drawing.Size(148, 448);
            this.dockableWindow1.TabIndex = 12;
            // 
            // contextMenuStrip_Main
            // 
            this.contextMenuStrip_Main.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem_AlignCascade,
            this.ToolStripMenuItem_AlignHorizontal,
            this.ToolStripMenuItem_AlignVertical,
            this.ToolStripMenuItem_Line1,
            this.ToolStripMenuItem_ChangeUserContext,
            this.ToolStripMenuItem_SetLanguageTo,
            this.ToolStripMenuItem_Chat});
            this.contextMenuStrip_Main.Name = "contextMenuStrip_Main";
            this.contextMenuStrip_Main.Size = new System.Drawing.Size(186, 120);
            // 
            // ToolStripMenuItem_AlignCascade
            // 
            this.ToolStripMenuItem_AlignCascade.Name = "ToolStripMenuItem_AlignCascade";
            this.ToolStripMenuItem_AlignCascade.Size = new System.Drawing.Size(185, 22);
            this.ToolStripMenuItem_AlignCascade.Text = "Align Cascade";
            this.ToolStripMenuItem_AlignCascade.Click += new System.EventHandler(this.ToolStripMenuItem_AlignCascade_Click);
            // 
            // ToolStripMenuItem_AlignHorizontal
            // 
            this.ToolStripMenuItem_AlignHorizontal.Name = "ToolStripMenuItem_AlignHorizontal";
            this.ToolStripMenuItem_AlignHorizontal.Size = new System.Drawing.Size(185, 22);
            this.ToolStripMenuItem_AlignHorizontal.Text = "Align Horizontal";
            this.ToolStripMenuItem_AlignHorizontal.Click += new System.EventHandler(this.ToolStripMenuItem_AlignHorizontal_Click);
            // 
            // ToolStripMenuItem_AlignVertical
            // 
            this.ToolStripMenuItem_AlignVertical.Name = "ToolStripMenuItem_AlignVertical";
            this.ToolStripMenuItem_AlignVertical.Size = new System.Drawing.Size(185, 22);
            this.ToolStripMenuItem_AlignVertical.Text = "Align Vertical";
            this.ToolStripMenuItem_AlignVertical.Click += new System.EventHandler(this.ToolStripMenuItem_AlignVertical_Click);
            // 
            // ToolStripMenuItem_Line1
            // 
            this.ToolStripMenuItem_Line1.Name = "ToolStripMenuItem_Line1";
            this.ToolStripMenuItem_Line1.Size = new System.Drawing.Size(182, 6);
            // 
            // ToolStripMenuItem_ChangeUserContext
            // 
            this.ToolStripMenuItem_ChangeUserContext.Name = "ToolStripMenuItem_ChangeUserContext";
            this.ToolStripMenuItem_ChangeUserContext.Size = new System.Drawing.Size(185, 22);
            this.ToolStripMenuItem_ChangeUserContext.Text = "Change User Context";
            this.ToolStripMenuItem_ChangeUserContext.Click += new System.EventHandler(this.ToolStripMenuItem_ChangeUserContext_Click);
            // 
            // ToolStripMenuItem_SetLanguageTo
            // 
            this.ToolStripMenuItem_SetLanguageTo.Name = "ToolStripMenuItem_SetLanguageTo";
            this.ToolStripMenuItem_SetLanguageTo.Size = new System.Drawing.Size(185, 22);
            this.ToolStripMenuItem_SetLanguageTo.Text = "Set Language to";
            this.ToolStripMenuItem_SetLanguageTo.Click += new System.EventHandler(this.ToolStripMenuItem_SetLanguageTo_Click);
            // 
            // ToolStripMenuItem_Chat
            // 
            this.ToolStripMenuItem_Chat.Name = "ToolStripMenuItem_Chat";
            this.ToolStripMenuItem_Chat.Size = new System.Drawing.Size(185, 22);
            this.ToolStripMenuItem_Chat.Text = "Chat";
            this.ToolStripMenuItem_Chat.Click += new System.EventHandler(this.ToolStripMenuItem_Chat_Click);
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(802, 471);
            this.ContextMenuStrip = this.contextMenuStrip_Main;
            this.Controls.Add(this._frmBaseAutoHideControl);
            this.Controls.Add(this.windowDockingArea1);
            this.Controls.Add(this._frmBaseUnpinnedTabAreaBottom);
            this.Controls.Add(this._frmBaseUnpinnedTabAreaTop);
            this.Controls.Add(this._frmBaseUnpinnedTabAreaRight);
            this.Controls.Add(this._frmBaseUnpinnedTabAreaLeft);
            this.Controls.Add(this.ultraStatusBar_Main);
            this.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.IsMdiContainer = true;
            this.KeyPreview = true;
            this.Name = "frmMain";
            this.Text = "frmMain";
            this.Activated += new System.EventHandler(this.frmMain_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmMain_FormClosing);
            this.Load += new System.EventHandler(this.frmMain_Load);
            this.Shown += new System.EventHandler(this.frmMain_Shown);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmMain_KeyDown);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.frmMain_KeyPress);
            this.Resize += new System.EventHandler(this.frmMain_Resize);
            ((System.ComponentModel.ISupportInitialize)(this.ultraExplorerBar_Main)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDockManager_Main)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraStatusBar_Main)).EndInit();
            this.windowDockingArea1.ResumeLayout(false);
            this.dockableWindow1.ResumeLayout(false);
            this.contextMenuStrip_Main.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
