namespace bradavel.windows.forms
{
    partial class frmHighlightEditor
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
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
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
            this.ctlHighlightEditor_Code = new bradavel.windows.controls.editors.ctlHighlightEditor();
            this.splitContainer_Horizontal = new System.Windows.Forms.SplitContainer();
            this.ctlGridOnline_Result = new bradavel.windows.controls.grids.ctlGridOnline();
            this.contextMenuStrip_Editor = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ToolStripMenuItem_Execute = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.ctlHighlightEditor_Code)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Horizontal)).BeginInit();
            this.splitContainer_Horizontal.Panel1.SuspendLayout();
            this.splitContainer_Horizontal.Panel2.SuspendLayout();
            this.splitContainer_Horizontal.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Result)).BeginInit();
            this.contextMenuStrip_Editor.SuspendLayout();
            this.SuspendLayout();
            // 
            // ctlHighlightEditor_Code
            // 
            this.ctlHighlightEditor_Code.AutoScrollMinSize = new System.Drawing.Size(27, 14);
            this.ctlHighlightEditor_Code.BackBrush = null;
            this.ctlHighlightEditor_Code.CharHeight = 14;
            this.ctlHighlightEditor_Code.CharWidth = 8;
            this.ctlHighlightEditor_Code.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.ctlHighlightEditor_Code.DisabledColor = System.Drawing.Color.FromArgb(((int)(((byte)(100)))), ((int)(((byte)(180)))), ((int)(((byte)(180)))), ((int)(((byte)(180)))));
            this.ctlHighlightEditor_Code.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlHighlightEditor_Code.Font = new System.Drawing.Font("Courier New", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ctlHighlightEditor_Code.IsReplaceMode = false;
            this.ctlHighlightEditor_Code.Location = new System.Drawing.Point(0, 0);
            this.ctlHighlightEditor_Code.Name = "ctlHighlightEditor_Code";
            this.ctlHighlightEditor_Code.Paddings = new System.Windows.Forms.Padding(0);
            this.ctlHighlightEditor_Code.SelectionColor = System.Drawing.Color.FromArgb(((int)(((byte)(60)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(255)))));
            this.ctlHighlightEditor_Code.Size = new System.Drawing.Size(650, 127);
            this.ctlHighlightEditor_Code.TabIndex = 3;
            this.ctlHighlightEditor_Code.Zoom = 100;
            this.ctlHighlightEditor_Code.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ctlHighlightEditor_Code_KeyDown);
            this.ctlHighlightEditor_Code.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ctlHighlightEditor_Code_KeyPress);
            // 
            // splitContainer_Horizontal
            // 
            this.splitContainer_Horizontal.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer_Horizontal.Location = new System.Drawing.Point(2, 5);
            this.splitContainer_Horizontal.Name = "splitContainer_Horizontal";
            this.splitContainer_Horizontal.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer_Horizontal.Panel1
            // 
            this.splitContainer_Horizontal.Panel1.Controls.Add(this.ctlHighlightEditor_Code);
            // 
            // splitContainer_Horizontal.Panel2
            // 
            this.splitContainer_Horizontal.Panel2.Controls.Add(this.ctlGridOnline_Result);
            this.splitContainer_Horizontal.Size = new System.Drawing.Size(650, 255);
            this.splitContainer_Horizontal.SplitterDistance = 127;
            this.splitContainer_Horizontal.TabIndex = 4;
            // 
            // ctlGridOnline_Result
            // 
            appearance22.BackColor = System.Drawing.SystemColors.Window;
            appearance22.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridOnline_Result.DisplayLayout.Appearance = appearance22;
            this.ctlGridOnline_Result.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridOnline_Result.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance7.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance7.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance7.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Result.DisplayLayout.GroupByBox.Appearance = appearance7;
            appearance8.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Result.DisplayLayout.GroupByBox.BandLabelAppearance = appearance8;
            this.ctlGridOnline_Result.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridOnline_Result.DisplayLayout.GroupByBox.Hidden = true;
            appearance9.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance9.BackColor2 = System.Drawing.SystemColors.Control;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridOnline_Result.DisplayLayout.GroupByBox.PromptAppearance = appearance9;
            this.ctlGridOnline_Result.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridOnline_Result.DisplayLayout.MaxRowScrollRegions = 1;
            appearance10.BackColor = System.Drawing.SystemColors.Window;
            appearance10.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridOnline_Result.DisplayLayout.Override.ActiveCellAppearance = appearance10;
            appearance11.BackColor = System.Drawing.SystemColors.Highlight;
            appearance11.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridOnline_Result.DisplayLayout.Override.ActiveRowAppearance = appearance11;
            this.ctlGridOnline_Result.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridOnline_Result.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance12.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Result.DisplayLayout.Override.CardAreaAppearance = appearance12;
            appearance13.BorderColor = System.Drawing.Color.Silver;
            appearance13.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridOnline_Result.DisplayLayout.Override.CellAppearance = appearance13;
            this.ctlGridOnline_Result.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridOnline_Result.DisplayLayout.Override.CellPadding = 0;
            appearance14.BackColor = System.Drawing.SystemColors.Control;
            appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance14.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance14.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridOnline_Result.DisplayLayout.Override.GroupByRowAppearance = appearance14;
            appearance15.TextHAlignAsString = "Left";
            this.ctlGridOnline_Result.DisplayLayout.Override.HeaderAppearance = appearance15;
            this.ctlGridOnline_Result.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridOnline_Result.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance16.BackColor = System.Drawing.SystemColors.Window;
            appearance16.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridOnline_Result.DisplayLayout.Override.RowAppearance = appearance16;
            this.ctlGridOnline_Result.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance17.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridOnline_Result.DisplayLayout.Override.TemplateAddRowAppearance = appearance17;
            this.ctlGridOnline_Result.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridOnline_Result.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridOnline_Result.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridOnline_Result.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlGridOnline_Result.Location = new System.Drawing.Point(0, 0);
            this.ctlGridOnline_Result.Name = "ctlGridOnline_Result";
            this.ctlGridOnline_Result.Size = new System.Drawing.Size(650, 124);
            this.ctlGridOnline_Result.TabIndex = 0;
            this.ctlGridOnline_Result.Text = "ctlGridOnline1";
            // 
            // contextMenuStrip_Editor
            // 
            this.contextMenuStrip_Editor.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem_Execute});
            this.contextMenuStrip_Editor.Name = "contextMenuStrip_Editor";
            this.contextMenuStrip_Editor.Size = new System.Drawing.Size(115, 26);
            // 
            // ToolStripMenuItem_Execute
            // 
            this.ToolStripMenuItem_Execute.Name = "ToolStripMenuItem_Execute";
            this.ToolStripMenuItem_Execute.Size = new System.Drawing.Size(114, 22);
            this.ToolStripMenuItem_Execute.Text = "Execute";
            this.ToolStripMenuItem_Execute.Click += new System.EventHandler(this.ToolStripMenuItem_Execute_Click);
            // 
            // frmHighlightEditor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(653, 296);
            this.Controls.Add(this.splitContainer_Horizontal);
            this.Name = "frmHighlightEditor";
            this.Text = "Highlight Editor";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmHighlightEditor_FormClosing);
            this.Load += new System.EventHandler(this.frmHighlightEditor_Load);
            this.Shown += new System.EventHandler(this.frmHighlightEditor_Shown);
            this.Controls.SetChildIndex(this.splitContainer_Horizontal, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlHighlightEditor_Code)).EndInit();
            this.splitContainer_Horizontal.Panel1.ResumeLayout(false);
            this.splitContainer_Horizontal.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Horizontal)).EndInit();
            this.splitContainer_Horizontal.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Result)).EndInit();
            this.contextMenuStrip_Editor.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private bradavel.windows.controls.editors.ctlHighlightEditor ctlHighlightEditor_Code;
        private System.Windows.Forms.SplitContainer splitContainer_Horizontal;
        private bradavel.windows.controls.grids.ctlGridOnline ctlGridOnline_Result;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip_Editor;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_Execute;
    }
}
