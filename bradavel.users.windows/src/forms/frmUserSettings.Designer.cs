namespace bradavel.users.windows.forms
{
    partial class frmUserSettings
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            this.ctlGridOnline_UserSettings = new bradavel.windows.controls.grids.ctlGridOnline();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_UserSettings)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlGridOnline_UserSettings
            // 
            this.ctlGridOnline_UserSettings.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance28.BackColor = System.Drawing.SystemColors.Window;
            appearance28.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridOnline_UserSettings.DisplayLayout.Appearance = appearance28;
            this.ctlGridOnline_UserSettings.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridOnline_UserSettings.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance29.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance29.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance29.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance29.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_UserSettings.DisplayLayout.GroupByBox.Appearance = appearance29;
            appearance30.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_UserSettings.DisplayLayout.GroupByBox.BandLabelAppearance = appearance30;
            this.ctlGridOnline_UserSettings.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance31.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance31.BackColor2 = System.Drawing.SystemColors.Control;
            appearance31.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
            appearance31.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_UserSettings.DisplayLayout.GroupByBox.PromptAppearance = appearance31;
            this.ctlGridOnline_UserSettings.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridOnline_UserSettings.DisplayLayout.MaxRowScrollRegions = 1;
            appearance32.BackColor = System.Drawing.SystemColors.Window;
            appearance32.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.ActiveCellAppearance = appearance32;
            appearance33.BackColor = System.Drawing.SystemColors.Highlight;
            appearance33.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.ActiveRowAppearance = appearance33;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance34.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.CardAreaAppearance = appearance34;
            appearance35.BorderColor = System.Drawing.Color.Silver;
            appearance35.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.CellAppearance = appearance35;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.CellPadding = 0;
            appearance36.BackColor = System.Drawing.SystemColors.Control;
            appearance36.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance36.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance36.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
            appearance36.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.GroupByRowAppearance = appearance36;
            appearance37.TextHAlignAsString = "Left";
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.HeaderAppearance = appearance37;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance38.BackColor = System.Drawing.SystemColors.Window;
            appearance38.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.RowAppearance = appearance38;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance39.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridOnline_UserSettings.DisplayLayout.Override.TemplateAddRowAppearance = appearance39;
            this.ctlGridOnline_UserSettings.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridOnline_UserSettings.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridOnline_UserSettings.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridOnline_UserSettings.Location = new System.Drawing.Point(3, 14);
            this.ctlGridOnline_UserSettings.Name = "ctlGridOnline_UserSettings";
            this.ctlGridOnline_UserSettings.Size = new System.Drawing.Size(278, 209);
            this.ctlGridOnline_UserSettings.TabIndex = 3;
            this.ctlGridOnline_UserSettings.Text = "ultraGrid1";
            // 
            // frmUserSettings
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 260);
            this.Controls.Add(this.ctlGridOnline_UserSettings);
            this.Name = "frmUserSettings";
            this.Text = "frmUserSettings";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmUserSettings_FormClosing);
            this.Load += new System.EventHandler(this.frmUserSettings_Load);
            this.Shown += new System.EventHandler(this.frmUserSettings_Shown);
            this.Controls.SetChildIndex(this.ctlGridOnline_UserSettings, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_UserSettings)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private bradavel.windows.controls.grids.ctlGridOnline ctlGridOnline_UserSettings;
    }
}
