using System;
using System.Collections.Generic;
using System.Windows.Forms;
using bradavel.windows.controls.grids.collections;

namespace bradavel.windows.controls.trees.forms
{
  /// <summary>
  /// Dialog that shows the columns of one tree node row as attributes and saves them through the
  /// current connection. With input_ID 0 it inserts a new row, otherwise it updates that row.
  /// </summary>
  public partial class frmNodeProperties : bradavel.windows.forms.foundation.frmStandard
  {
    private bradavel.languages.foundation.clsLanguages private_clsLanguages = new bradavel.languages.foundation.clsLanguages();

    public int input_ID = 0;
    public string input_Description = "";
    public string input_Database = "";
    public string input_Schema = "";
    public string input_Table = "";
    public List<string> input_ColumnsHidden = new List<string>();
    public List<string[]> input_ColumnsDefaultValues = new List<string[]>();
    public ValueListCollection input_ColumnsValueLists;

    public frmNodeProperties()
    {
      InitializeComponent();
      ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
      ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
    }

    private void frmNodeProperties_Load(object sender, System.EventArgs e)
    {
      try
      {
        this.Text = input_Description;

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

    private void frmNodeProperties_Shown(object sender, EventArgs e)
    {
      try
      {
        if (input_Parent != null)
        {
          this.Icon = input_Parent.Icon;
        }

        // The grid is loaded in Shown so the form is visible while the row is read.
        ctlGridAttributesOffline_Node.DataSource = null;
        ctlGridAttributesOffline_Node.input_clsData = bradavel.data._Variables.current_clsData;
        ctlGridAttributesOffline_Node.input_Parent = this;
        ctlGridAttributesOffline_Node.input_ID = input_ID;
        ctlGridAttributesOffline_Node.input_Database = input_Database;
        ctlGridAttributesOffline_Node.input_Schema = input_Schema;
        ctlGridAttributesOffline_Node.input_Table = input_Table;
        ctlGridAttributesOffline_Node.input_ColumnsHidden = input_ColumnsHidden;
        ctlGridAttributesOffline_Node.input_ColumnsDefaultValues = input_ColumnsDefaultValues;
        ctlGridAttributesOffline_Node.input_ColumnsValueLists = input_ColumnsValueLists;
        ctlGridAttributesOffline_Node.Load();
        ctlGridAttributesOffline_Node.SetLayout();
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
        // An empty mandatory attribute shows its message and the dialog stays open.
        if (!ctlGridAttributesOffline_Node.CheckMandatorys(true) || !ctlGridAttributesOffline_Node.Save())
        {
          return;
        }

        this.DialogResult = DialogResult.OK;
        this.Close();
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }

    /// <summary>
    /// Closing without a DialogResult leaves Cancel, so the tree is not reloaded.
    /// </summary>
    private void ctlButton_Right_Click(object sender, System.EventArgs e)
    {
      try
      {
        this.Close();
      }
      catch (System.Exception ex)
      {
        bradavel.windows.messaging.clsMessaging.ShowError(ex, this);
      }
    }
  }
}
