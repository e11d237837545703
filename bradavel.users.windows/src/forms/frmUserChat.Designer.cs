namespace bradavel.users.windows.forms
{
    partial class frmUserChat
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
            this.ctlGridDataTable_Users = new bradavel.windows.controls.grids.ctlGridDataTable();
            this.ctlChat_Messages = new bradavel.windows.controls.ctlChat();
            this.splitContainer_Vertical = new System.Windows.Forms.SplitContainer();
            this.ctlButton_Send = new bradavel.windows.controls.buttons.ctlButton();
            this.ctlTextBox_Message = new bradavel.windows.controls.editors.ctlTextBox();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Users)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Vertical)).BeginInit();
            this.splitContainer_Vertical.Panel1.SuspendLayout();
            this.splitContainer_Vertical.Panel2.SuspendLayout();
            this.splitContainer_Vertical.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Message)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlGridDataTable_Users
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridDataTable_Users.DisplayLayout.Appearance = appearance1;
            this.ctlGridDataTable_Users.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataTable_Users.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Users.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_Users.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridDataTable_Users.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataTable_Users.DisplayLayout.GroupByBox.Hidden = true;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_Users.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridDataTable_Users.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridDataTable_Users.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridDataTable_Users.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridDataTable_Users.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridDataTable_Users.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridDataTable_Users.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Users.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridDataTable_Users.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridDataTable_Users.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridDataTable_Users.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Users.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridDataTable_Users.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridDataTable_Users.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridDataTable_Users.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridDataTable_Users.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridDataTable_Users.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridDataTable_Users.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridDataTable_Users.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridDataTable_Users.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridDataTable_Users.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridDataTable_Users.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlGridDataTable_Users.Location = new System.Drawing.Point(0, 0);
            this.ctlGridDataTable_Users.Name = "ctlGridDataTable_Users";
            this.ctlGridDataTable_Users.Size = new System.Drawing.Size(163, 322);
            this.ctlGridDataTable_Users.TabIndex = 3;
            this.ctlGridDataTable_Users.Text = "ctlGridDataTable1";
            this.ctlGridDataTable_Users.AfterRowActivate += new System.EventHandler(this.ctlGridDataTable_Users_AfterRowActivate);
            // 
            // ctlChat_Messages
            // 
            this.ctlChat_Messages.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlChat_Messages.BackColor = System.Drawing.Color.Black;
            this.ctlChat_Messages.Location = new System.Drawing.Point(2, 0);
            this.ctlChat_Messages.Name = "ctlChat_Messages";
            this.ctlChat_Messages.Size = new System.Drawing.Size(318, 290);
            this.ctlChat_Messages.TabIndex = 4;
            this.ctlChat_Messages.Text = "";
            // 
            // splitContainer_Vertical
            // 
            this.splitContainer_Vertical.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer_Vertical.Location = new System.Drawing.Point(3, 6);
            this.splitContainer_Vertical.Name = "splitContainer_Vertical";
            // 
            // splitContainer_Vertical.Panel1
            // 
            this.splitContainer_Vertical.Panel1.Controls.Add(this.ctlGridDataTable_Users);
            // 
            // splitContainer_Vertical.Panel2
            // 
            this.splitContainer_Vertical.Panel2.Controls.Add(this.ctlButton_Send);
            this.splitContainer_Vertical.Panel2.Controls.Add(this.ctlTextBox_Message);
            this.splitContainer_Vertical.Panel2.Controls.Add(this.ctlChat_Messages);
            this.splitContainer_Vertical.Size = new System.Drawing.Size(490, 322);
            this.splitContainer_Vertical.SplitterDistance = 163;
            this.splitContainer_Vertical.TabIndex = 5;
            // 
            // ctlButton_Send
            // 
            this.ctlButton_Send.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Send.Location = new System.Drawing.Point(245, 296);
            this.ctlButton_Send.Name = "ctlButton_Send";
            this.ctlButton_Send.Size = new System.Drawing.Size(75, 23);
            this.ctlButton_Send.TabIndex = 6;
            this.ctlButton_Send.Text = "Send";
            this.ctlButton_Send.UseVisualStyleBackColor = true;
            this.ctlButton_Send.Click += new System.EventHandler(this.ctlButton_Send_Click);
            // 
            // ctlTextBox_Message
            // 
            this.ctlTextBox_Message.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_Message.Location = new System.Drawing.Point(3, 297);
            this.ctlTextBox_Message.Name = "ctlTextBox_Message";
            this.ctlTextBox_Message.Size = new System.Drawing.Size(236, 23);
            this.ctlTextBox_Message.TabIndex = 5;
            // 
            // frmUserChat
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(496, 361);
            this.Controls.Add(this.splitContainer_Vertical);
            this.Name = "frmUserChat";
            this.Text = "frmUserChat";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmUserChat_FormClosing);
            this.Load += new System.EventHandler(this.frmUserChat_Load);
            this.Shown += new System.EventHandler(this.frmUserChat_Shown);
            this.Controls.SetChildIndex(this.splitContainer_Vertical, 0);
            this.ctlPanel_Bottom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Users)).EndInit();
            this.splitContainer_Vertical.Panel1.ResumeLayout(false);
            this.splitContainer_Vertical.Panel2.ResumeLayout(false);
            this.splitContainer_Vertical.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Vertical)).EndInit();
            this.splitContainer_Vertical.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_Message)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private bradavel.windows.controls.grids.ctlGridDataTable ctlGridDataTable_Users;
        private bradavel.windows.controls.ctlChat ctlChat_Messages;
        private System.Windows.Forms.SplitContainer splitContainer_Vertical;
        private bradavel.windows.controls.buttons.ctlButton ctlButton_Send;
        private bradavel.windows.controls.editors.ctlTextBox ctlTextBox_Message;
    }
}
