namespace bradavel.users.forms
{
    partial class frmStart
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            this.ctlGridDataSet_Users = new bradavel.windows.controls.grids.ctlGridDataSet();
            this.contextMenuStrip_Start = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ToolStripMenuItem_EditUser = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_DeleteUser = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_Line1 = new System.Windows.Forms.ToolStripSeparator();
            this.ToolStripMenuItem_UserSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_UserPermissions = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_UserAddress = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_SetUserPassword = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_UserDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_UserGroupsAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_UserGroupsRemove = new System.Windows.Forms.ToolStripMenuItem();
            this.ctlButton_CreateUser = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlButton_Groups = new bradavel.windows.controls.buttons.ctlButton();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_Users)).BeginInit();
            this.contextMenuStrip_Start.SuspendLayout();
            this.SuspendLayout();
            // 
            // ctlGridDataSet_Users
            // 
            this.ctlGridDataSet_Users.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlGridDataSet_Users.ContextMenuStrip = this.contextMenuStrip_Start;
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridDataSet_Users.DisplayLayout.Appearance = appearance1;
            this.ctlGridDataSet_Users.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataSet_Users.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataSet_Users.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataSet_Users.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridDataSet_Users.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataSet_Users.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataSet_Users.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridDataSet_Users.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridDataSet_Users.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridDataSet_Users.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridDataSet_Users.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridDataSet_Users.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridDataSet_Users.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataSet_Users.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridDataSet_Users.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridDataSet_Users.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridDataSet_Users.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataSet_Users.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridDataSet_Users.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridDataSet_Users.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridDataSet_Users.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridDataSet_Users.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridDataSet_Users.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridDataSet_Users.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridDataSet_Users.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridDataSet_Users.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridDataSet_Users.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridDataSet_Users.Location = new System.Drawing.Point(3, 98);
            this.ctlGridDataSet_Users.Name = "ctlGridDataSet_Users";
            this.ctlGridDataSet_Users.Size = new System.Drawing.Size(631, 219);
            this.ctlGridDataSet_Users.TabIndex = 3;
            this.ctlGridDataSet_Users.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ctlGridDataSet_Users_MouseDown);
            // 
            // contextMenuStrip_Start
            // 
            this.contextMenuStrip_Start.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem_EditUser,
            this.ToolStripMenuItem_DeleteUser,
            this.ToolStripMenuItem_Line1,
            this.ToolStripMenuItem_UserSettings,
            this.ToolStripMenuItem_UserPermissions,
            this.ToolStripMenuItem_UserAddress,
            this.ToolStripMenuItem_SetUserPassword,
            this.ToolStripMenuItem_UserDetails,
            this.ToolStripMenuItem_UserGroupsAdd,
            this.ToolStripMenuItem_UserGroupsRemove});
            this.contextMenuStrip_Start.Name = "contextMenuStrip_Start";
            this.contextMenuStrip_Start.Size = new System.Drawing.Size(185, 208);
            // 
            // ToolStripMenuItem_EditUser
            // 
            this.ToolStripMenuItem_EditUser.Name = "ToolStripMenuItem_EditUser";
            this.ToolStripMenuItem_EditUser.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_EditUser.Text = "Edit User";
            this.ToolStripMenuItem_EditUser.Click += new System.EventHandler(this.ToolStripMenuItem_EditUser_Click);
            // 
            // ToolStripMenuItem_DeleteUser
            // 
            this.ToolStripMenuItem_DeleteUser.Name = "ToolStripMenuItem_DeleteUser";
            this.ToolStripMenuItem_DeleteUser.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_DeleteUser.Text = "Delete User";
            this.ToolStripMenuItem_DeleteUser.Click += new System.EventHandler(this.ToolStripMenuItem_DeleteUser_Click);
            // 
            // ToolStripMenuItem_Line1
            // 
            this.ToolStripMenuItem_Line1.Name = "ToolStripMenuItem_Line1";
            this.ToolStripMenuItem_Line1.Size = new System.Drawing.Size(181, 6);
            // 
            // ToolStripMenuItem_UserSettings
            // 
            this.ToolStripMenuItem_UserSettings.Name = "ToolStripMenuItem_UserSettings";
            this.ToolStripMenuItem_UserSettings.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_UserSettings.Text = "User Settings";
            this.ToolStripMenuItem_UserSettings.Click += new System.EventHandler(this.ToolStripMenuItem_UserSettings_Click);
            // 
            // ToolStripMenuItem_UserPermissions
            // 
            this.ToolStripMenuItem_UserPermissions.Name = "ToolStripMenuItem_UserPermissions";
            this.ToolStripMenuItem_UserPermissions.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_UserPermissions.Text = "User Permissions";
            this.ToolStripMenuItem_UserPermissions.Click += new System.EventHandler(this.ToolStripMenuItem_UserPermissions_Click);
            // 
            // ToolStripMenuItem_UserAddress
            // 
            this.ToolStripMenuItem_UserAddress.Name = "ToolStripMenuItem_UserAddress";
            this.ToolStripMenuItem_UserAddress.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_UserAddress.Text = "User Address";
            this.ToolStripMenuItem_UserAddress.Click += new System.EventHandler(this.ToolStripMenuItem_UserAddress_Click);
            // 
            // ToolStripMenuItem_SetUserPassword
            // 
            this.ToolStripMenuItem_SetUserPassword.Name = "ToolStripMenuItem_SetUserPassword";
            this.ToolStripMenuItem_SetUserPassword.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_SetUserPassword.Text = "Set User Password";
            this.ToolStripMenuItem_SetUserPassword.Click += new System.EventHandler(this.ToolStripMenuItem_SetUserPassword_Click);
            // 
            // ToolStripMenuItem_UserDetails
            // 
            this.ToolStripMenuItem_UserDetails.Name = "ToolStripMenuItem_UserDetails";
            this.ToolStripMenuItem_UserDetails.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_UserDetails.Text = "User Details";
            this.ToolStripMenuItem_UserDetails.Click += new System.EventHandler(this.ToolStripMenuItem_UserDetails_Click);
            // 
            // ToolStripMenuItem_UserGroupsAdd
            // 
            this.ToolStripMenuItem_UserGroupsAdd.Name = "ToolStripMenuItem_UserGroupsAdd";
            this.ToolStripMenuItem_UserGroupsAdd.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_UserGroupsAdd.Text = "User Groups Add";
            this.ToolStripMenuItem_UserGroupsAdd.Click += new System.EventHandler(this.ToolStripMenuItem_UserGroupsAdd_Click);
            // 
            // ToolStripMenuItem_UserGroupsRemove
            // 
            this.ToolStripMenuItem_UserGroupsRemove.Name = "ToolStripMenuItem_UserGroupsRemove";
            this.ToolStripMenuItem_UserGroupsRemove.Size = new System.Drawing.Size(184, 22);
            this.ToolStripMenuItem_UserGroupsRemove.Text = "User Groups Remove";
            this.ToolStripMenuItem_UserGroupsRemove.Click += new System.EventHandler(this.ToolStripMenuItem_UserGroupsRemove_Click);
            // 
            // ctlButton_CreateUser
            // 
            this.ctlButton_CreateUser.Location = new System.Drawing.Point(3, 12);
            this.ctlButton_CreateUser.Name = "ctlButton_CreateUser";
            this.ctlButton_CreateUser.Size = new System.Drawing.Size(80, 80);
            this.ctlButton_CreateUser.TabIndex = 4;
            this.ctlButton_CreateUser.Text = "Create User";
            this.ctlButton_CreateUser.UseVisualStyleBackColor = true;
            // 
            // ctlButton_Groups
            // 
            this.ctlButton_Groups.Location = new System.Drawing.Point(89, 12);
            this.ctlButton_Groups.Name = "ctlButton_Groups";
            this.ctlButton_Groups.Size = new System.Drawing.Size(80, 80);
            this.ctlButton_Groups.TabIndex = 5;
            this.ctlButton_Groups.Text = "Groups";
            this.ctlButton_Groups.UseVisualStyleBackColor = true;
            this.ctlButton_Groups.Click += new System.EventHandler(this.ctlButton_Groups_Click);
            // 
            // frmStart
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(637, 354);
            this.Controls.Add(this.ctlButton_Groups);
            this.Controls.Add(this.ctlButton_CreateUser);
            this.Controls.Add(this.ctlGridDataSet_Users);
            this.Name = "frmStart";
            this.Text = "frmStart";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmStart_FormClosing);
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            this.Controls.SetChildIndex(this.ctlGridDataSet_Users, 0);
            this.Controls.SetChildIndex(this.ctlButton_CreateUser, 0);
            this.Controls.SetChildIndex(this.ctlButton_Groups, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataSet_Users)).EndInit();
            this.contextMenuStrip_Start.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private bradavel.windows.controls.grids.ctlGridDataSet ctlGridDataSet_Users;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip_Start;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_EditUser;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_DeleteUser;
        private System.Windows.Forms.ToolStripSeparator ToolStripMenuItem_Line1;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_UserSettings;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_UserPermissions;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_UserAddress;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_SetUserPassword;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_UserDetails;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_UserGroupsAdd;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_UserGroupsRemove;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_CreateUser;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_Groups;
    }
}
