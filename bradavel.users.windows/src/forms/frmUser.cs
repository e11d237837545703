/*
 * Displays and saves one user record through an attribute grid, in either ADD or UPDATE mode as
 * set by input_ActionType. The constructor wires the two inherited buttons. Load applies texts and
 * starts a wait indicator. Shown subscribes to the static language and login events, configures
 * and loads the grid, and then stops the indicator. FormClosing removes the subscriptions. The
 * left button validates the grid, checks for a duplicate user in ADD mode, saves, and closes with
 * OK. Each handler catches its own exceptions and reports them through clsMessaging.ShowError
 * instead of letting them escape.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.users.windows.forms
{
  public partial class frmUser : bradavel.windows.forms.foundation.frmStandard
  {
    /// <summary>
    /// Created and configured in InitializeComponent in the designer partial; all loading and
    /// saving of the user goes through this grid.
    /// </summary>
    private bradavel.windows.controls.grids.ctlGridAttributesOffline ctlGridAttributesOffline_User;
    private bradavel.languages.foundation.clsLanguages
      private_clsLanguages = new bradavel.languages.foundation.clsLanguages();
    private bradavel.layout.windows.clsLayout private_clsLayout =
      new bradavel.layout.windows.clsLayout();
    /// <summary>
    /// Built from current_clsData when the form is constructed; supplies the hidden columns,
    /// defaults, templates, value lists and texts for the grid.
    /// </summary>
    private bradavel.users.windows.clsUsers private_windows_clsUsers =
      new bradavel.users.windows.clsUsers(bradavel.data._Variables.current_clsData);

    /// <summary>
    /// Compared exactly with "ADD" and "UPDATE"; with any other value the left button does nothing
    /// and no hidden-column list is given to the grid. It must be set before the form is shown,
    /// because Shown reads it.
    /// </summary>
    public string input_ActionType = "ADD";
    /// <summary>
    /// Passed to the grid as input_ID when it loads; it stays 0 unless the caller sets it.
    /// </summary>
    public int input_UserID = 0;
    public string input_User = "";

    public frmUser()
    {
      InitializeComponent();
      // The left button acts as Save and the right button as Cancel; SetTexts gives them those
      // captions.
      ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
      ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
    }

    private void frmUser_Load(object sender, System.EventArgs e)
    {
      try
      {
        if (input_WithSetTexts)
        {
          this.SetTexts();
        }

        // The wait state started here is ended in frmUser_Shown after the grid has loaded, so it
        // covers the time between Load and Shown.
        Cursor.Current = Cursors.WaitCursor;
        base.WaitStart(private_clsLanguages.GetText("global.Wait",
          bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

        SetLayout();
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    private void frmUser_Shown(object sender, EventArgs e)
    {
      // *** Set eventhandlers:
      try
      {
        // These subscriptions are static events, so they keep this form reachable; FormClosing
        // removes them under the same runtime condition.
        if (bradavel.windows._Variables.static_IsRuntime)
        {
          bradavel.languages.foundation.clsLanguages.LanguageChanged +=
            new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(
            this.clsLanguages_LanguageChanged);
          bradavel.users.windows.login.clsLogin.ContextSwitched +=
            new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(
            this.clsLogin_ContextSwitched);
        }

        // *** Icon:
        if (input_Parent != null)
        {
          this.Icon = input_Parent.Icon;
        }

        // Runs after the form is displayed, while the wait indicator from Load is still active.
        Load_ctlGridAttributesOffline_User();

        base.WaitStop();
        Cursor.Current = Cursors.Default;
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    private void frmUser_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
    {
      // *** Reset eventhandlers:

      try
      {
        if (bradavel.windows._Variables.static_IsRuntime)
        {
          // Removing with a new delegate works because delegates compare equal when their target
          // and method match.
          bradavel.languages.foundation.clsLanguages.LanguageChanged -=
            new bradavel.languages.foundation.clsLanguages.clsLanguages_LanguageChanged_EventHandler(
            this.clsLanguages_LanguageChanged);
          bradavel.users.windows.login.clsLogin.ContextSwitched -=
            new bradavel.users.windows.login.clsLogin.clsLogin_ContextSwitched_EventHandler(
            this.clsLogin_ContextSwitched);
        }
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    private void ctlButton_Left_Click(object sender, System.EventArgs e)
    {
      try
      {
        if (input_ActionType == "ADD")
        {
          // When a mandatory attribute is missing, it returns and the form stays open for
          // correction.
          if (!ctlGridAttributesOffline_User.CheckMandatorys(true))
          {
            return;
          }

          // *** Check Exists:
          bradavel.users.data.clsUsers users =
            new bradavel.users.data.clsUsers(bradavel.data._Variables.current_clsData);
          // The brackets are stripped from the attribute name, so [X] becomes X, to read that
          // column's value from the grid; the same value is then shown in the duplicate message.
          if (users.Exists(ctlGridAttributesOffline_User.GetValue(
            bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")).ToString()))
          {
            System.Windows.Forms.MessageBox.Show(private_clsLanguages.GetText(
              "frmUser.User.Exists",
              bradavel.users.foundation._Variables.static_LanguageNamespace,
              "User already exists !")
              + Environment.NewLine +
              ctlGridAttributesOffline_User.GetValue(
              bradavel.users.data._Variables.static_attribute_User.Replace("[", "").Replace("]", "")).ToString(),
              bradavel.foundation._Variables.static_Name);
            return;
          }

          // *** Save:
          ctlGridAttributesOffline_User.Save();

          // *** Return:
          this.DialogResult = System.Windows.Forms.DialogResult.OK;
          // After Close, the UPDATE check below is still reached, but input_ActionType is still
          // "ADD", so it is skipped.
          this.Close();
        }

        // UPDATE skips the existence check, since the record being edited already exists.
        if (input_ActionType == "UPDATE")
        {
          // *** Check mandatory attributes:
          if (!ctlGridAttributesOffline_User.CheckMandatorys(true))
          {
            return;
          }

          // *** Save:
          ctlGridAttributesOffline_User.Save();

          // *** Return:
          DialogResult = System.Windows.Forms.DialogResult.OK;
          Close();
        }
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    private void ctlButton_Right_Click(object sender, System.EventArgs e)
    {
      // *** Return:
      try
      {
        // Closes without setting DialogResult, so a caller using ShowDialog receives Cancel rather
        // than OK.
        this.Close();
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    /// <summary>
    /// Raised through the static LanguageChanged subscription made in Shown; it re-applies the
    /// captions only when input_WithSetTexts is set.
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
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    private void clsLogin_ContextSwitched()
    {
      try
      {
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    protected void SetLayout()
    {
      try
      {
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    /// <summary>
    /// Each GetText call gets a key, a namespace and an English text as its last argument.
    /// </summary>
    public void SetTexts()
    {
      try
      {
        // *** Buttons:
        ctlButton_Left.Text = private_clsLanguages.GetText("global.Save",
          bradavel.foundation._Variables.static_LanguageNamespace, "Save");
        ctlButton_Right.Text = private_clsLanguages.GetText("global.Cancel",
          bradavel.foundation._Variables.static_LanguageNamespace, "Cancel");
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    private void Load_ctlGridAttributesOffline_User()
    {
      try
      {
        // *** DataSource:
        ctlGridAttributesOffline_User.DataSource = null;
        ctlGridAttributesOffline_User.input_clsData = bradavel.data._Variables.current_clsData;
        // For ADD this is normally 0; for UPDATE it selects the user whose attributes are loaded.
        ctlGridAttributesOffline_User.input_ID = input_UserID;
        ctlGridAttributesOffline_User.input_Attribute_ID =
          bradavel.users.data._Variables.static_attribute_ID;
        ctlGridAttributesOffline_User.input_RowHeight = 30;

        // *** Database:
        ctlGridAttributesOffline_User.input_Database =
          bradavel.data._Variables.current_clsData.GetDatabase(
          bradavel.users.data._Variables.static_Database);

        // *** Schema:
        ctlGridAttributesOffline_User.input_Schema =
          bradavel.users.data._Variables.static_Schema;

        // *** Table:
        ctlGridAttributesOffline_User.input_Table =
          bradavel.users.data._Variables.static_table_Users;

        // *** Columnss Hidden:
        if (input_ActionType == "ADD")
        {
          // Passes false for ADD and true for UPDATE to GetGridColumnsHidden, so each mode may
          // hide a different set of columns.
          ctlGridAttributesOffline_User.input_ColumnsHidden =
            private_windows_clsUsers.GetGridColumnsHidden(false);
        }

        if (input_ActionType == "UPDATE")
        {
          ctlGridAttributesOffline_User.input_ColumnsHidden =
            private_windows_clsUsers.GetGridColumnsHidden(true);
        }

        // *** Columns Default Values:
        ctlGridAttributesOffline_User.input_ColumnsDefaultValues =
          private_windows_clsUsers.GetGridColumnsDefaultValues();

        // *** Columns Templates:
        ctlGridAttributesOffline_User.input_ColumnsTemplates =
          private_windows_clsUsers.GetGridColumnsTemplates();

        // *** Columns Value Lists:
        ctlGridAttributesOffline_User.input_ColumnsValueLists =
          private_windows_clsUsers.GetGridColumnsValueLists();

        // *** Columns Texts:
        ctlGridAttributesOffline_User.input_ColumnsTexts =
          private_windows_clsUsers.GetGridColumnsTexts();

        // *** Load:
        ctlGridAttributesOffline_User.Load();
        // Load runs first so that SetLayout acts on the columns it created.
        ctlGridAttributesOffline_User.SetLayout();
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }
  }
}
