using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using bradavel.data.convert;
using bradavel.languages.foundation;
using bradavel.windows.messaging;
using bradavel.windows.forms.foundation;
using bradavel.windows.controls.grids.foundation;
using briraRo.data.exam;
using briraRo.data.group;
using briraRo.data.user;

namespace briraRo.groupassign.forms
{
    /// <summary>
    /// The groups; for the chosen one every exam and every user (administrators aside), ticked when
    /// they belong to the group. Save puts the newly ticked ones into the group and takes the
    /// unticked ones out.
    /// </summary>
    public class frmStart : frmStandard
    {
        private clsLanguages private_clsLanguages = new clsLanguages();

        private bradavel.windows.controls.grids.ctlGridDataTable ctlGridDataTable_Groups;
        private ctlDataGridView DataGridView_Exams;
        private ctlDataGridView DataGridView_Users;

        public frmStart()
        {
            InitializeComponent();

            ctlButton_Left.Click += new EventHandler(ctlButton_Left_Click);
            ctlButton_Right.Click += new EventHandler(ctlButton_Right_Click);
            ctlGridDataTable_Groups.AfterRowActivate += new EventHandler(ctlGridDataTable_Groups_AfterRowActivate);
        }

        private void InitializeComponent()
        {
            this.ctlGridDataTable_Groups = new bradavel.windows.controls.grids.ctlGridDataTable();
            this.DataGridView_Exams = new ctlDataGridView();
            this.DataGridView_Users = new ctlDataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Groups)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView_Exams)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView_Users)).BeginInit();
            this.SuspendLayout();
            this.ctlGridDataTable_Groups.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.ctlGridDataTable_Groups.Location = new System.Drawing.Point(3, 10);
            this.ctlGridDataTable_Groups.Name = "ctlGridDataTable_Groups";
            this.ctlGridDataTable_Groups.Size = new System.Drawing.Size(205, 303);
            this.ctlGridDataTable_Groups.TabIndex = 3;
            this.DataGridView_Exams.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.DataGridView_Exams.Location = new System.Drawing.Point(214, 10);
            this.DataGridView_Exams.Name = "DataGridView_Exams";
            this.DataGridView_Exams.Size = new System.Drawing.Size(207, 303);
            this.DataGridView_Exams.TabIndex = 4;
            this.DataGridView_Users.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.DataGridView_Users.Location = new System.Drawing.Point(427, 10);
            this.DataGridView_Users.Name = "DataGridView_Users";
            this.DataGridView_Users.Size = new System.Drawing.Size(207, 303);
            this.DataGridView_Users.TabIndex = 5;
            this.ClientSize = new System.Drawing.Size(637, 348);
            this.Controls.Add(this.ctlGridDataTable_Groups);
            this.Controls.Add(this.DataGridView_Exams);
            this.Controls.Add(this.DataGridView_Users);
            this.Name = "frmStart";
            this.Text = "Group Assign";
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Groups)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView_Exams)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataGridView_Users)).EndInit();
            this.ResumeLayout(false);
        }

        private void frmStart_Load(object sender, EventArgs e)
        {
            try
            {
                if (input_WithSetTexts) { SetTexts(); }
                Cursor.Current = Cursors.WaitCursor;
                WaitStart(private_clsLanguages.GetText("global.Wait", bradavel.foundation._Variables.static_LanguageNamespace, "waiting"));

                ctlGridDataTable_Groups.input_DataTable = new clsGroups(briraRo.foundation._Variables.static_clsData).GetGroupsVectors();
                ctlGridDataTable_Groups.input_IDColumn = ctlGridDataTable_Groups.input_DataTable.Columns.IndexOf("ID");
                ctlGridDataTable_Groups.input_WithFullRowSelect = true;
                ctlGridDataTable_Groups.input_WithRowSelectors = false;
                ctlGridDataTable_Groups.input_WithDataMerge = false;
                ctlGridDataTable_Groups.Load();
                ctlGridDataTable_Groups.SetLayout();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private void frmStart_Shown(object sender, EventArgs e)
        {
            try
            {
                WaitStop();
                Cursor.Current = Cursors.Default;
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        private int GroupID
        {
            get { return ctlGridDataTable_Groups.ActiveRow == null ? 0 : Convert.ToInt32(ctlGridDataTable_Groups.ActiveRow.Cells["ID"].Value); }
        }

        private void ctlGridDataTable_Groups_AfterRowActivate(object sender, EventArgs e)
        {
            try
            {
                Load_DataGridViews();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        // Save
        private void ctlButton_Left_Click(object sender, EventArgs e)
        {
            try
            {
                if (GroupID == 0) return;
                clsExams exams = new clsExams(briraRo.foundation._Variables.static_clsData);
                clsGroups groups = new clsGroups(briraRo.foundation._Variables.static_clsData);
                foreach (DataRow dr in Changes(DataGridView_Exams))
                {
                    if ((bool)dr["Select"]) exams.AddToGroup(Convert.ToInt32(dr["Key"]), GroupID);
                    else exams.RemoveFromGroup(Convert.ToInt32(dr["Key"]), GroupID);
                }
                foreach (DataRow dr in Changes(DataGridView_Users))
                {
                    if ((bool)dr["Select"]) groups.AddUserToGroup(Convert.ToInt32(dr["Key"]), GroupID);
                    else groups.RemoveUserFromGroup(Convert.ToInt32(dr["Key"]), GroupID);
                }

                Load_DataGridViews();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// The rows ticked or unticked since the list was loaded, the edit of the current row included.
        /// </summary>
        private IEnumerable<DataRow> Changes(ctlDataGridView _DataGridView)
        {
            _DataGridView.EndEdit();
            BindingContext[_DataGridView.DataSource].EndCurrentEdit();
            DataTable changes = ((DataTable)_DataGridView.DataSource).GetChanges();
            return changes == null ? new DataRow[0] : changes.Select();
        }

        private void ctlButton_Right_Click(object sender, EventArgs e)
        {
            try
            {
                Close();
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        public void SetTexts()
        {
            try
            {
                Text = private_clsLanguages.GetText("plugin.Name", _Variables.static_LanguageNamespace, _Variables.static_PlugInName);
                ctlButton_Left.Text = private_clsLanguages.GetText("global.Save", bradavel.foundation._Variables.static_LanguageNamespace, "Save");
                ctlButton_Right.Text = private_clsLanguages.GetText("global.Close", bradavel.foundation._Variables.static_LanguageNamespace, "Close");
            }
            catch (Exception ex) { clsMessaging.ShowError(ex, this); }
        }

        /// <summary>
        /// The group's exams and users, each list as Key (ID), Value (name) and Select (in the group).
        /// </summary>
        private void Load_DataGridViews()
        {
            if (GroupID == 0) return;
            clsExams exams = new clsExams(briraRo.foundation._Variables.static_clsData);
            clsUsers users = new clsUsers(briraRo.foundation._Variables.static_clsData);
            Load_DataGridView(DataGridView_Exams, exams.GetExamsInbound(GroupID), exams.GetExamsOutbound(GroupID));
            Load_DataGridView(DataGridView_Users, users.GetUsersInbound(GroupID), users.GetUsersOutbound(GroupID));
        }

        private void Load_DataGridView(ctlDataGridView _DataGridView, List<KeyValuePair<int, string>> _Inbound, List<KeyValuePair<int, string>> _Outbound)
        {
            DataTable table = new clsConvert().GetDataTable<KeyValuePair<int, string>>(_Inbound);
            table.Columns.Add("Select", typeof(bool));
            foreach (DataRow dr in table.Rows) dr["Select"] = true;
            foreach (KeyValuePair<int, string> item in _Outbound)
            {
                DataRow dr = table.NewRow();
                dr["Key"] = item.Key;
                dr["Value"] = item.Value;
                dr["Select"] = false;
                table.Rows.Add(dr);
            }
            // Save hands on only what was ticked or unticked since.
            table.AcceptChanges();

            _DataGridView.DataSource = table;
            _DataGridView.SetLayout();
            _DataGridView.Columns["Key"].Visible = false;
            _DataGridView.Columns["Value"].ReadOnly = true;
            _DataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            _DataGridView.RowHeadersVisible = false;
            _DataGridView.AllowUserToAddRows = false;
            _DataGridView.AllowUserToDeleteRows = false;
        }
    }
}
