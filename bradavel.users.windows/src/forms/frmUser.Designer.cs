namespace bradavel.users.windows.forms
{
  partial class frmUser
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
      this.ctlGridAttributesOffline_User = new bradavel.windows.controls.grids.ctlGridAttributesOffline();
      ((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_User)).BeginInit();
      this.SuspendLayout();
      // 
      // ctlGridAttributesOffline_User
      // 
      this.ctlGridAttributesOffline_User.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
      this.ctlGridAttributesOffline_User.DisplayLayout.Appearance.BackColor = System.Drawing.SystemColors.Window;
      this.ctlGridAttributesOffline_User.DisplayLayout.Appearance.BorderColor = System.Drawing.SystemColors.InactiveCaption;
      this.ctlGridAttributesOffline_User.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
      this.ctlGridAttributesOffline_User.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.Appearance.BackColor = System.Drawing.SystemColors.ActiveBorder;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.Appearance.BackColor2 = System.Drawing.SystemColors.ControlDark;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.Appearance.BorderColor = System.Drawing.SystemColors.Window;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.BandLabelAppearance.ForeColor = System.Drawing.SystemColors.GrayText;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.PromptAppearance.BackColor = System.Drawing.SystemColors.ControlLightLight;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.PromptAppearance.BackColor2 = System.Drawing.SystemColors.Control;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.PromptAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
      this.ctlGridAttributesOffline_User.DisplayLayout.GroupByBox.PromptAppearance.ForeColor = System.Drawing.SystemColors.GrayText;
      this.ctlGridAttributesOffline_User.DisplayLayout.MaxColScrollRegions = 1;
      this.ctlGridAttributesOffline_User.DisplayLayout.MaxRowScrollRegions = 1;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.ActiveCellAppearance.BackColor = System.Drawing.SystemColors.Window;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.ActiveCellAppearance.ForeColor = System.Drawing.SystemColors.ControlText;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.ActiveRowAppearance.BackColor = System.Drawing.SystemColors.Highlight;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.ActiveRowAppearance.ForeColor = System.Drawing.SystemColors.HighlightText;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.CardAreaAppearance.BackColor = System.Drawing.SystemColors.Window;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.Color.Silver;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.CellPadding = 0;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.GroupByRowAppearance.BackColor = System.Drawing.SystemColors.Control;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.GroupByRowAppearance.BackColor2 = System.Drawing.SystemColors.ControlDark;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.GroupByRowAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.GroupByRowAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.GroupByRowAppearance.BorderColor = System.Drawing.SystemColors.Window;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.HeaderAppearance.TextHAlignAsString = "Left";
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.RowAppearance.BackColor = System.Drawing.SystemColors.Window;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.RowAppearance.BorderColor = System.Drawing.Color.Silver;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
      this.ctlGridAttributesOffline_User.DisplayLayout.Override.TemplateAddRowAppearance.BackColor = System.Drawing.SystemColors.ControlLight;
      this.ctlGridAttributesOffline_User.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
      this.ctlGridAttributesOffline_User.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
      this.ctlGridAttributesOffline_User.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
      this.ctlGridAttributesOffline_User.Location = new System.Drawing.Point(3, 12);
      this.ctlGridAttributesOffline_User.Name = "ctlGridAttributesOffline_User";
      this.ctlGridAttributesOffline_User.Size = new System.Drawing.Size(278, 215);
      this.ctlGridAttributesOffline_User.TabIndex = 3;
      this.ctlGridAttributesOffline_User.Text = "ultraGrid1";

      // 
      // frmUser
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(284, 260);
      this.Controls.Add(this.ctlGridAttributesOffline_User);
      this.Name = "frmUser";
      this.Text = "frmUser";
      this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmUser_FormClosing);
      this.Load += new System.EventHandler(this.frmUser_Load);
      this.Shown += new System.EventHandler(this.frmUser_Shown);
      this.Controls.SetChildIndex(this.ctlGridAttributesOffline_User, 0);
      ((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_User)).EndInit();
      this.ResumeLayout(false);

    }

    #endregion
  }
}
