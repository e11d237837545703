using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace briraRo.windows.forms
{
    public partial class frmChapter
    {
        private System.ComponentModel.IContainer components = null;

        private bradavel.windows.controls.grids.ctlGridAttributesOffline ctlGridAttributesOffline_Chapter;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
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
            this.ctlGridAttributesOffline_Chapter = new bradavel.windows.controls.grids.ctlGridAttributesOffline();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_Chapter)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlGridAttributesOffline_Chapter
            // 
            this.ctlGridAttributesOffline_Chapter.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Appearance = appearance1;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridAttributesOffline_Chapter.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridAttributesOffline_Chapter.Location = new System.Drawing.Point(3, 14);
            this.ctlGridAttributesOffline_Chapter.Name = "ctlGridAttributesOffline_Chapter";
            this.ctlGridAttributesOffline_Chapter.Size = new System.Drawing.Size(631, 303);
            this.ctlGridAttributesOffline_Chapter.TabIndex = 3;
            this.ctlGridAttributesOffline_Chapter.Text = "ultraGrid1";
            // 
            // frmChapter
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(637, 354);
            this.Controls.Add(this.ctlGridAttributesOffline_Chapter);
            this.Name = "frmChapter";
            this.Text = "frmChapter";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmChapter_FormClosing);
            this.Load += new System.EventHandler(this.frmChapter_Load);
            this.Shown += new System.EventHandler(this.frmChapter_Shown);
            this.Controls.SetChildIndex(this.ctlGridAttributesOffline_Chapter, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridAttributesOffline_Chapter)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
