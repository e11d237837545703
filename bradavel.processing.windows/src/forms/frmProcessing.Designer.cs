namespace bradavel.processing.windows.forms
{
    partial class frmProcessing
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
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
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ctlGridOnline_Parameters = new bradavel.processing.windows.controls.ctlGridOnline_Parameters();
            this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ctlGridOnline_Lists = new bradavel.processing.windows.controls.ctlGridOnline_Lists();
            this.splitContainer_Vertical = new System.Windows.Forms.SplitContainer();
            this.ctlTreeViewOnline_Process = new bradavel.processing.windows.controls.ctlTreeViewOnline_Processes();
            this.ctlTabControl_Processing = new bradavel.windows.controls.ctlTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.ultraTabPageControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Parameters)).BeginInit();
            this.ultraTabPageControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Lists)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Vertical)).BeginInit();
            this.splitContainer_Vertical.Panel1.SuspendLayout();
            this.splitContainer_Vertical.Panel2.SuspendLayout();
            this.splitContainer_Vertical.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTreeViewOnline_Process)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTabControl_Processing)).BeginInit();
            this.ctlTabControl_Processing.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraTabPageControl1
            // 
            this.ultraTabPageControl1.Controls.Add(this.ctlGridOnline_Parameters);
            this.ultraTabPageControl1.Location = new System.Drawing.Point(1, 23);
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            this.ultraTabPageControl1.Size = new System.Drawing.Size(439, 315);
            // 
            // ctlGridOnline_Parameters
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridOnline_Parameters.DisplayLayout.Appearance = appearance1;
            this.ctlGridOnline_Parameters.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridOnline_Parameters.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Parameters.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Parameters.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridOnline_Parameters.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Parameters.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridOnline_Parameters.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridOnline_Parameters.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridOnline_Parameters.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridOnline_Parameters.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridOnline_Parameters.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridOnline_Parameters.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridOnline_Parameters.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridOnline_Parameters.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlGridOnline_Parameters.Location = new System.Drawing.Point(0, 0);
            this.ctlGridOnline_Parameters.Name = "ctlGridOnline_Parameters";
            this.ctlGridOnline_Parameters.Size = new System.Drawing.Size(439, 315);
            this.ctlGridOnline_Parameters.TabIndex = 0;
            this.ctlGridOnline_Parameters.Text = "ultraGrid1";
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.ctlGridOnline_Lists);
            this.ultraTabPageControl2.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            this.ultraTabPageControl2.Size = new System.Drawing.Size(445, 321);
            // 
            // ctlGridOnline_Lists
            // 
            appearance13.BackColor = System.Drawing.SystemColors.Window;
            appearance13.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridOnline_Lists.DisplayLayout.Appearance = appearance13;
            this.ctlGridOnline_Lists.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridOnline_Lists.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance14.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance14.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Lists.DisplayLayout.GroupByBox.Appearance = appearance14;
            appearance15.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Lists.DisplayLayout.GroupByBox.BandLabelAppearance = appearance15;
            this.ctlGridOnline_Lists.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance16.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance16.BackColor2 = System.Drawing.SystemColors.Control;
            appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Lists.DisplayLayout.GroupByBox.PromptAppearance = appearance16;
            this.ctlGridOnline_Lists.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridOnline_Lists.DisplayLayout.MaxRowScrollRegions = 1;
            appearance17.BackColor = System.Drawing.SystemColors.Window;
            appearance17.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridOnline_Lists.DisplayLayout.Override.ActiveCellAppearance = appearance17;
            appearance18.BackColor = System.Drawing.SystemColors.Highlight;
            appearance18.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridOnline_Lists.DisplayLayout.Override.ActiveRowAppearance = appearance18;
            this.ctlGridOnline_Lists.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridOnline_Lists.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance19.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Lists.DisplayLayout.Override.CardAreaAppearance = appearance19;
            appearance20.BorderColor = System.Drawing.Color.Silver;
            appearance20.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridOnline_Lists.DisplayLayout.Override.CellAppearance = appearance20;
            this.ctlGridOnline_Lists.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridOnline_Lists.DisplayLayout.Override.CellPadding = 0;
            appearance21.BackColor = System.Drawing.SystemColors.Control;
            appearance21.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance21.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance21.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Lists.DisplayLayout.Override.GroupByRowAppearance = appearance21;
            appearance22.TextHAlignAsString = "Left";
            this.ctlGridOnline_Lists.DisplayLayout.Override.HeaderAppearance = appearance22;
            this.ctlGridOnline_Lists.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.ctlGridOnline_Lists.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance23.BackColor = System.Drawing.SystemColors.Window;
            appearance23.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridOnline_Lists.DisplayLayout.Override.RowAppearance = appearance23;
            this.ctlGridOnline_Lists.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance24.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridOnline_Lists.DisplayLayout.Override.TemplateAddRowAppearance = appearance24;
            this.ctlGridOnline_Lists.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridOnline_Lists.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridOnline_Lists.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridOnline_Lists.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlGridOnline_Lists.Location = new System.Drawing.Point(0, 0);
            this.ctlGridOnline_Lists.Name = "ctlGridOnline_Lists";
            this.ctlGridOnline_Lists.Size = new System.Drawing.Size(445, 321);
            this.ctlGridOnline_Lists.TabIndex = 0;
            this.ctlGridOnline_Lists.Text = "ultraGrid1";
            // 
            // splitContainer_Vertical
            // 
            this.splitContainer_Vertical.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer_Vertical.Location = new System.Drawing.Point(0, 8);
            this.splitContainer_Vertical.Name = "splitContainer_Vertical";
            // 
            // splitContainer_Vertical.Panel1
            // 
            this.splitContainer_Vertical.Panel1.Controls.Add(this.ctlTreeViewOnline_Process);
            // 
            // splitContainer_Vertical.Panel2
            // 
            this.splitContainer_Vertical.Panel2.Controls.Add(this.ctlTabControl_Processing);
            this.splitContainer_Vertical.Size = new System.Drawing.Size(679, 347);
            this.splitContainer_Vertical.SplitterDistance = 226;
            this.splitContainer_Vertical.TabIndex = 3;
            // 
            // ctlTreeViewOnline_Process
            // 
            this.ctlTreeViewOnline_Process.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance25.BackColor = System.Drawing.Color.WhiteSmoke;
            this.ctlTreeViewOnline_Process.Appearance = appearance25;
            this.ctlTreeViewOnline_Process.HideSelection = false;
            this.ctlTreeViewOnline_Process.Location = new System.Drawing.Point(3, 3);
            this.ctlTreeViewOnline_Process.Name = "ctlTreeViewOnline_Process";
            this.ctlTreeViewOnline_Process.SelectedNode = null;
            this.ctlTreeViewOnline_Process.Size = new System.Drawing.Size(220, 339);
            this.ctlTreeViewOnline_Process.TabIndex = 0;
            // 
            // ctlTabControl_Processing
            // 
            this.ctlTabControl_Processing.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTabControl_Processing.Controls.Add(this.ultraTabSharedControlsPage1);
            this.ctlTabControl_Processing.Controls.Add(this.ultraTabPageControl1);
            this.ctlTabControl_Processing.Controls.Add(this.ultraTabPageControl2);
            this.ctlTabControl_Processing.Location = new System.Drawing.Point(3, 3);
            this.ctlTabControl_Processing.Name = "ctlTabControl_Processing";
            this.ctlTabControl_Processing.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.ctlTabControl_Processing.Size = new System.Drawing.Size(443, 341);
            this.ctlTabControl_Processing.TabIndex = 0;
            ultraTab1.Key = "Parameters";
            ultraTab1.TabPage = this.ultraTabPageControl1;
            ultraTab1.Text = "Parameters";
            ultraTab2.Key = "Lists";
            ultraTab2.TabPage = this.ultraTabPageControl2;
            ultraTab2.Text = "Lists";
            this.ctlTabControl_Processing.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
            // 
            // ultraTabSharedControlsPage1
            // 
            this.ultraTabSharedControlsPage1.Location = new System.Drawing.Point(-10000, -10000);
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            this.ultraTabSharedControlsPage1.Size = new System.Drawing.Size(439, 315);
            // 
            // frmProcessing
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(679, 386);
            this.Controls.Add(this.splitContainer_Vertical);
            this.Name = "frmProcessing";
            this.Text = "frmProcessing";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmProcessing_FormClosing);
            this.Load += new System.EventHandler(this.frmProcessing_Load);
            this.Shown += new System.EventHandler(this.frmProcessing_Shown);
            this.Controls.SetChildIndex(this.splitContainer_Vertical, 0);
            this.ultraTabPageControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Parameters)).EndInit();
            this.ultraTabPageControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Lists)).EndInit();
            this.splitContainer_Vertical.Panel1.ResumeLayout(false);
            this.splitContainer_Vertical.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Vertical)).EndInit();
            this.splitContainer_Vertical.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlTreeViewOnline_Process)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTabControl_Processing)).EndInit();
            this.ctlTabControl_Processing.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitContainer_Vertical;
        private bradavel.processing.windows.controls.ctlTreeViewOnline_Processes ctlTreeViewOnline_Process;
        private bradavel.windows.controls.ctlTabControl ctlTabControl_Processing;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl1;
        private bradavel.processing.windows.controls.ctlGridOnline_Parameters ctlGridOnline_Parameters;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl2;
        private bradavel.processing.windows.controls.ctlGridOnline_Lists ctlGridOnline_Lists;

    }
}
