namespace bradavel.windows.forms
{
	partial class frmDetailTables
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
			Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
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
			Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance45 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance47 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.ctlGridOnline_DetailKeyTexts = new bradavel.windows.controls.grids.ctlGridOnline();
			this.ultraTabPageControl3 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.ctlGridOnline_DetailKeyValues = new bradavel.windows.controls.grids.ctlGridOnline();
			this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.ctlGridOnline_Details = new bradavel.windows.controls.grids.ctlGridOnline();
			this.ctlGridOnline_DetailKeys = new bradavel.windows.controls.grids.ctlGridOnline();
			this.ctlTabControl_DetailTables = new bradavel.windows.controls.ctlTabControl();
			this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
			this.splitContainer_DetailTables = new System.Windows.Forms.SplitContainer();
			this.ultraTabPageControl2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_DetailKeyTexts)).BeginInit();
			this.ultraTabPageControl3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_DetailKeyValues)).BeginInit();
			this.ultraTabPageControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Details)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_DetailKeys)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ctlTabControl_DetailTables)).BeginInit();
			this.ctlTabControl_DetailTables.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer_DetailTables)).BeginInit();
			this.splitContainer_DetailTables.Panel1.SuspendLayout();
			this.splitContainer_DetailTables.Panel2.SuspendLayout();
			this.splitContainer_DetailTables.SuspendLayout();
			this.SuspendLayout();
			// 
			// ultraTabPageControl2
			// 
			this.ultraTabPageControl2.Controls.Add(this.ctlGridOnline_DetailKeyTexts);
			this.ultraTabPageControl2.Location = new System.Drawing.Point(1, 23);
			this.ultraTabPageControl2.Name = "ultraTabPageControl2";
			this.ultraTabPageControl2.Size = new System.Drawing.Size(780, 223);
			// 
			// ctlGridOnline_DetailKeyTexts
			// 
			appearance1.BackColor = System.Drawing.SystemColors.Window;
			appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Appearance = appearance1;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance2.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.GroupByBox.Appearance = appearance2;
			appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.GroupByBox.Hidden = true;
			appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance4.BackColor2 = System.Drawing.SystemColors.Control;
			appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.MaxColScrollRegions = 1;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.MaxRowScrollRegions = 1;
			appearance5.BackColor = System.Drawing.SystemColors.Window;
			appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.ActiveCellAppearance = appearance5;
			appearance6.BackColor = System.Drawing.SystemColors.Highlight;
			appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.ActiveRowAppearance = appearance6;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance7.BackColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.CardAreaAppearance = appearance7;
			appearance8.BorderColor = System.Drawing.Color.Silver;
			appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.CellAppearance = appearance8;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.CellPadding = 0;
			appearance9.BackColor = System.Drawing.SystemColors.Control;
			appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance9.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.GroupByRowAppearance = appearance9;
			appearance10.TextHAlignAsString = "Left";
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.HeaderAppearance = appearance10;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance11.BackColor = System.Drawing.SystemColors.Window;
			appearance11.BorderColor = System.Drawing.Color.Silver;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.RowAppearance = appearance11;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.ctlGridOnline_DetailKeyTexts.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			this.ctlGridOnline_DetailKeyTexts.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ctlGridOnline_DetailKeyTexts.Location = new System.Drawing.Point(0, 0);
			this.ctlGridOnline_DetailKeyTexts.Name = "ctlGridOnline_DetailKeyTexts";
			this.ctlGridOnline_DetailKeyTexts.Size = new System.Drawing.Size(780, 223);
			this.ctlGridOnline_DetailKeyTexts.TabIndex = 0;
			this.ctlGridOnline_DetailKeyTexts.Text = "ctlGridOnline2";
			this.ctlGridOnline_DetailKeyTexts.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGridOnline_DetailKeyTexts_InitializeRow);
			// 
			// ultraTabPageControl3
			// 
			this.ultraTabPageControl3.Controls.Add(this.ctlGridOnline_DetailKeyValues);
			this.ultraTabPageControl3.Location = new System.Drawing.Point(-10000, -10000);
			this.ultraTabPageControl3.Name = "ultraTabPageControl3";
			this.ultraTabPageControl3.Size = new System.Drawing.Size(780, 223);
			// 
			// ctlGridOnline_DetailKeyValues
			// 
			appearance13.BackColor = System.Drawing.SystemColors.Window;
			appearance13.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Appearance = appearance13;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance14.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance14.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.GroupByBox.Appearance = appearance14;
			appearance15.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.GroupByBox.BandLabelAppearance = appearance15;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.GroupByBox.Hidden = true;
			appearance16.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance16.BackColor2 = System.Drawing.SystemColors.Control;
			appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.GroupByBox.PromptAppearance = appearance16;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.MaxColScrollRegions = 1;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.MaxRowScrollRegions = 1;
			appearance17.BackColor = System.Drawing.SystemColors.Window;
			appearance17.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.ActiveCellAppearance = appearance17;
			appearance18.BackColor = System.Drawing.SystemColors.Highlight;
			appearance18.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.ActiveRowAppearance = appearance18;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance19.BackColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.CardAreaAppearance = appearance19;
			appearance20.BorderColor = System.Drawing.Color.Silver;
			appearance20.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.CellAppearance = appearance20;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.CellPadding = 0;
			appearance21.BackColor = System.Drawing.SystemColors.Control;
			appearance21.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance21.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance21.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.GroupByRowAppearance = appearance21;
			appearance22.TextHAlignAsString = "Left";
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.HeaderAppearance = appearance22;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance23.BackColor = System.Drawing.SystemColors.Window;
			appearance23.BorderColor = System.Drawing.Color.Silver;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.RowAppearance = appearance23;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance24.BackColor = System.Drawing.SystemColors.ControlLight;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.Override.TemplateAddRowAppearance = appearance24;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.ctlGridOnline_DetailKeyValues.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			this.ctlGridOnline_DetailKeyValues.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ctlGridOnline_DetailKeyValues.Location = new System.Drawing.Point(0, 0);
			this.ctlGridOnline_DetailKeyValues.Name = "ctlGridOnline_DetailKeyValues";
			this.ctlGridOnline_DetailKeyValues.Size = new System.Drawing.Size(780, 223);
			this.ctlGridOnline_DetailKeyValues.TabIndex = 0;
			this.ctlGridOnline_DetailKeyValues.Text = "ctlGridOnline1";
			this.ctlGridOnline_DetailKeyValues.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGridOnline_DetailKeyValues_InitializeRow);
			// 
			// ultraTabPageControl1
			// 
			this.ultraTabPageControl1.Controls.Add(this.ctlGridOnline_Details);
			this.ultraTabPageControl1.Location = new System.Drawing.Point(-10000, -10000);
			this.ultraTabPageControl1.Name = "ultraTabPageControl1";
			this.ultraTabPageControl1.Size = new System.Drawing.Size(780, 223);
			// 
			// ctlGridOnline_Details
			// 
			appearance25.BackColor = System.Drawing.SystemColors.Window;
			appearance25.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.ctlGridOnline_Details.DisplayLayout.Appearance = appearance25;
			this.ctlGridOnline_Details.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_Details.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance26.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance26.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance26.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_Details.DisplayLayout.GroupByBox.Appearance = appearance26;
			appearance27.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_Details.DisplayLayout.GroupByBox.BandLabelAppearance = appearance27;
			this.ctlGridOnline_Details.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_Details.DisplayLayout.GroupByBox.Hidden = true;
			appearance28.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance28.BackColor2 = System.Drawing.SystemColors.Control;
			appearance28.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance28.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_Details.DisplayLayout.GroupByBox.PromptAppearance = appearance28;
			this.ctlGridOnline_Details.DisplayLayout.MaxColScrollRegions = 1;
			this.ctlGridOnline_Details.DisplayLayout.MaxRowScrollRegions = 1;
			appearance29.BackColor = System.Drawing.SystemColors.Window;
			appearance29.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ctlGridOnline_Details.DisplayLayout.Override.ActiveCellAppearance = appearance29;
			appearance30.BackColor = System.Drawing.SystemColors.Highlight;
			appearance30.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.ctlGridOnline_Details.DisplayLayout.Override.ActiveRowAppearance = appearance30;
			this.ctlGridOnline_Details.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.ctlGridOnline_Details.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance31.BackColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_Details.DisplayLayout.Override.CardAreaAppearance = appearance31;
			appearance32.BorderColor = System.Drawing.Color.Silver;
			appearance32.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.ctlGridOnline_Details.DisplayLayout.Override.CellAppearance = appearance32;
			this.ctlGridOnline_Details.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.ctlGridOnline_Details.DisplayLayout.Override.CellPadding = 0;
			appearance33.BackColor = System.Drawing.SystemColors.Control;
			appearance33.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance33.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance33.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance33.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_Details.DisplayLayout.Override.GroupByRowAppearance = appearance33;
			appearance34.TextHAlignAsString = "Left";
			this.ctlGridOnline_Details.DisplayLayout.Override.HeaderAppearance = appearance34;
			this.ctlGridOnline_Details.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.ctlGridOnline_Details.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance35.BackColor = System.Drawing.SystemColors.Window;
			appearance35.BorderColor = System.Drawing.Color.Silver;
			this.ctlGridOnline_Details.DisplayLayout.Override.RowAppearance = appearance35;
			this.ctlGridOnline_Details.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance36.BackColor = System.Drawing.SystemColors.ControlLight;
			this.ctlGridOnline_Details.DisplayLayout.Override.TemplateAddRowAppearance = appearance36;
			this.ctlGridOnline_Details.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.ctlGridOnline_Details.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.ctlGridOnline_Details.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			this.ctlGridOnline_Details.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ctlGridOnline_Details.Location = new System.Drawing.Point(0, 0);
			this.ctlGridOnline_Details.Name = "ctlGridOnline_Details";
			this.ctlGridOnline_Details.Size = new System.Drawing.Size(780, 223);
			this.ctlGridOnline_Details.TabIndex = 0;
			this.ctlGridOnline_Details.Text = "ctlGridOnline1";
			this.ctlGridOnline_Details.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGridOnline_Details_InitializeRow);
			// 
			// ctlGridOnline_DetailKeys
			// 
			appearance37.BackColor = System.Drawing.SystemColors.Window;
			appearance37.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Appearance = appearance37;
			this.ctlGridOnline_DetailKeys.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_DetailKeys.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance38.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance38.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance38.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance38.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeys.DisplayLayout.GroupByBox.Appearance = appearance38;
			appearance39.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_DetailKeys.DisplayLayout.GroupByBox.BandLabelAppearance = appearance39;
			this.ctlGridOnline_DetailKeys.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.ctlGridOnline_DetailKeys.DisplayLayout.GroupByBox.Hidden = true;
			appearance40.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance40.BackColor2 = System.Drawing.SystemColors.Control;
			appearance40.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance40.ForeColor = System.Drawing.SystemColors.GrayText;
			this.ctlGridOnline_DetailKeys.DisplayLayout.GroupByBox.PromptAppearance = appearance40;
			this.ctlGridOnline_DetailKeys.DisplayLayout.MaxColScrollRegions = 1;
			this.ctlGridOnline_DetailKeys.DisplayLayout.MaxRowScrollRegions = 1;
			appearance41.BackColor = System.Drawing.SystemColors.Window;
			appearance41.ForeColor = System.Drawing.SystemColors.ControlText;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.ActiveCellAppearance = appearance41;
			appearance42.BackColor = System.Drawing.SystemColors.Highlight;
			appearance42.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.ActiveRowAppearance = appearance42;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance43.BackColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.CardAreaAppearance = appearance43;
			appearance44.BorderColor = System.Drawing.Color.Silver;
			appearance44.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.CellAppearance = appearance44;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.CellPadding = 0;
			appearance45.BackColor = System.Drawing.SystemColors.Control;
			appearance45.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance45.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance45.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance45.BorderColor = System.Drawing.SystemColors.Window;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.GroupByRowAppearance = appearance45;
			appearance46.TextHAlignAsString = "Left";
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.HeaderAppearance = appearance46;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance47.BackColor = System.Drawing.SystemColors.Window;
			appearance47.BorderColor = System.Drawing.Color.Silver;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.RowAppearance = appearance47;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance48.BackColor = System.Drawing.SystemColors.ControlLight;
			this.ctlGridOnline_DetailKeys.DisplayLayout.Override.TemplateAddRowAppearance = appearance48;
			this.ctlGridOnline_DetailKeys.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.ctlGridOnline_DetailKeys.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.ctlGridOnline_DetailKeys.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			this.ctlGridOnline_DetailKeys.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ctlGridOnline_DetailKeys.Location = new System.Drawing.Point(0, 0);
			this.ctlGridOnline_DetailKeys.Name = "ctlGridOnline_DetailKeys";
			this.ctlGridOnline_DetailKeys.Size = new System.Drawing.Size(784, 127);
			this.ctlGridOnline_DetailKeys.TabIndex = 3;
			this.ctlGridOnline_DetailKeys.Text = "ctlGridOnline1";
			this.ctlGridOnline_DetailKeys.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGridOnline_DetailKeys_InitializeRow);
			this.ctlGridOnline_DetailKeys.AfterRowActivate += new System.EventHandler(this.ctlGridOnline_DetailKeys_AfterRowActivate);
			// 
			// ctlTabControl_DetailTables
			// 
			this.ctlTabControl_DetailTables.Controls.Add(this.ultraTabSharedControlsPage1);
			this.ctlTabControl_DetailTables.Controls.Add(this.ultraTabPageControl1);
			this.ctlTabControl_DetailTables.Controls.Add(this.ultraTabPageControl2);
			this.ctlTabControl_DetailTables.Controls.Add(this.ultraTabPageControl3);
			this.ctlTabControl_DetailTables.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ctlTabControl_DetailTables.Location = new System.Drawing.Point(0, 0);
			this.ctlTabControl_DetailTables.Name = "ctlTabControl_DetailTables";
			this.ctlTabControl_DetailTables.SharedControlsPage = this.ultraTabSharedControlsPage1;
			this.ctlTabControl_DetailTables.Size = new System.Drawing.Size(784, 249);
			this.ctlTabControl_DetailTables.TabIndex = 4;
			ultraTab1.Key = "Texts";
			ultraTab1.TabPage = this.ultraTabPageControl2;
			ultraTab1.Text = "Texts";
			ultraTab2.Key = "Values";
			ultraTab2.TabPage = this.ultraTabPageControl3;
			ultraTab2.Text = "Values";
			ultraTab3.Key = "Details";
			ultraTab3.TabPage = this.ultraTabPageControl1;
			ultraTab3.Text = "Details";
			this.ctlTabControl_DetailTables.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
			ultraTab1,
			ultraTab2,
			ultraTab3});
			// 
			// ultraTabSharedControlsPage1
			// 
			this.ultraTabSharedControlsPage1.Location = new System.Drawing.Point(-10000, -10000);
			this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
			this.ultraTabSharedControlsPage1.Size = new System.Drawing.Size(780, 223);
			// 
			// splitContainer_DetailTables
			// 
			this.splitContainer_DetailTables.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContainer_DetailTables.Location = new System.Drawing.Point(0, 8);
			this.splitContainer_DetailTables.Name = "splitContainer_DetailTables";
			this.splitContainer_DetailTables.Orientation = System.Windows.Forms.Orientation.Horizontal;
			this.splitContainer_DetailTables.Panel1.Controls.Add(this.ctlGridOnline_DetailKeys);
			this.splitContainer_DetailTables.Panel2.Controls.Add(this.ctlTabControl_DetailTables);
			this.splitContainer_DetailTables.Size = new System.Drawing.Size(784, 380);
			this.splitContainer_DetailTables.SplitterDistance = 127;
			this.splitContainer_DetailTables.TabIndex = 5;
			this.splitContainer_DetailTables.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitContainer_DetailTables_SplitterMoved);
			// 
			// frmDetailTables
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(784, 419);
			this.Controls.Add(this.splitContainer_DetailTables);
			this.Name = "frmDetailTables";
			this.Text = "frmDetailTables";
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmDetailTables_FormClosing);
			this.Load += new System.EventHandler(this.frmDetailTables_Load);
			this.Shown += new System.EventHandler(this.frmDetailTables_Shown);
			this.Controls.SetChildIndex(this.splitContainer_DetailTables, 0);
			this.ultraTabPageControl2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_DetailKeyTexts)).EndInit();
			this.ultraTabPageControl3.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_DetailKeyValues)).EndInit();
			this.ultraTabPageControl1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_Details)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ctlGridOnline_DetailKeys)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ctlTabControl_DetailTables)).EndInit();
			this.ctlTabControl_DetailTables.ResumeLayout(false);
			this.splitContainer_DetailTables.Panel1.ResumeLayout(false);
			this.splitContainer_DetailTables.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer_DetailTables)).EndInit();
			this.splitContainer_DetailTables.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion

		private bradavel.windows.controls.grids.ctlGridOnline ctlGridOnline_DetailKeys;
		private bradavel.windows.controls.ctlTabControl ctlTabControl_DetailTables;
		private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl1;
		private bradavel.windows.controls.grids.ctlGridOnline ctlGridOnline_Details;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl2;
		private bradavel.windows.controls.grids.ctlGridOnline ctlGridOnline_DetailKeyTexts;
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl3;
		private bradavel.windows.controls.grids.ctlGridOnline ctlGridOnline_DetailKeyValues;
		private System.Windows.Forms.SplitContainer splitContainer_DetailTables;
	}
}
