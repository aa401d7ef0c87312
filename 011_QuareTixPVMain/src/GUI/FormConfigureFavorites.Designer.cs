namespace QuareTix.PV.Main.GUI
{
	partial class FormConfigureFavorites
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormConfigureFavorites));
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
			this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
			this.tableLayoutPanelContent = new System.Windows.Forms.TableLayoutPanel();
			this.groupBoxProducts = new Infragistics.Win.Misc.UltraGroupBox();
			this.tableLayoutPanelProducts = new System.Windows.Forms.TableLayoutPanel();
			this.comboBoxCompanyOrCountry = new System.Windows.Forms.ComboBox();
			this.gridProducts = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.labelCompanyOrCountry = new System.Windows.Forms.Label();
			this.toolStripProducts = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonSelectAll = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonDeselectAll = new System.Windows.Forms.ToolStripButton();
			this.comboBoxProductType = new System.Windows.Forms.ComboBox();
			this.labelProductType = new System.Windows.Forms.Label();
			this.groupBoxFavorites = new Infragistics.Win.Misc.UltraGroupBox();
			this.tableLayoutPanelFavorites = new System.Windows.Forms.TableLayoutPanel();
			this.gridFavorites = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.toolStripFavorites = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonSelectAllFavorites = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonDeselectAllFavorites = new System.Windows.Forms.ToolStripButton();
			this.panelButtons = new System.Windows.Forms.Panel();
			this.buttonHelp = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonOk = new System.Windows.Forms.Button();
			this.toolStripHeader = new System.Windows.Forms.ToolStrip();
			this.tableLayoutPanelMain.SuspendLayout();
			this.tableLayoutPanelContent.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxProducts)).BeginInit();
			this.groupBoxProducts.SuspendLayout();
			this.tableLayoutPanelProducts.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.gridProducts)).BeginInit();
			this.toolStripProducts.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxFavorites)).BeginInit();
			this.groupBoxFavorites.SuspendLayout();
			this.tableLayoutPanelFavorites.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.gridFavorites)).BeginInit();
			this.toolStripFavorites.SuspendLayout();
			this.panelButtons.SuspendLayout();
			this.SuspendLayout();
			// 
			// tableLayoutPanelMain
			// 
			resources.ApplyResources(this.tableLayoutPanelMain, StringTable.Get("7"));
			this.tableLayoutPanelMain.Controls.Add(this.tableLayoutPanelContent, 1, 0);
			this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 1);
			this.tableLayoutPanelMain.Name = StringTable.Get("8");
			// 
			// tableLayoutPanelContent
			// 
			resources.ApplyResources(this.tableLayoutPanelContent, StringTable.Get("9"));
			this.tableLayoutPanelContent.Controls.Add(this.groupBoxProducts, 1, 4);
			this.tableLayoutPanelContent.Controls.Add(this.comboBoxProductType, 1, 2);
			this.tableLayoutPanelContent.Controls.Add(this.labelProductType, 1, 1);
			this.tableLayoutPanelContent.Controls.Add(this.groupBoxFavorites, 3, 4);
			this.tableLayoutPanelContent.Name = StringTable.Get("10");
			// 
			// groupBoxProducts
			// 
			this.groupBoxProducts.Controls.Add(this.tableLayoutPanelProducts);
			resources.ApplyResources(this.groupBoxProducts, StringTable.Get("11"));
			this.groupBoxProducts.Name = StringTable.Get("12");
			// 
			// tableLayoutPanelProducts
			// 
			resources.ApplyResources(this.tableLayoutPanelProducts, StringTable.Get("13"));
			this.tableLayoutPanelProducts.Controls.Add(this.comboBoxCompanyOrCountry, 1, 2);
			this.tableLayoutPanelProducts.Controls.Add(this.gridProducts, 1, 5);
			this.tableLayoutPanelProducts.Controls.Add(this.labelCompanyOrCountry, 1, 1);
			this.tableLayoutPanelProducts.Controls.Add(this.toolStripProducts, 1, 4);
			this.tableLayoutPanelProducts.Name = StringTable.Get("14");
			// 
			// comboBoxCompanyOrCountry
			// 
			resources.ApplyResources(this.comboBoxCompanyOrCountry, StringTable.Get("15"));
			this.comboBoxCompanyOrCountry.FormattingEnabled = true;
			this.comboBoxCompanyOrCountry.Name = StringTable.Get("16");
			this.comboBoxCompanyOrCountry.SelectedIndexChanged += new System.EventHandler(this.OnCountryOrTarifChanged);
			// 
			// gridProducts
			// 
			appearance1.BackColor = System.Drawing.SystemColors.Window;
			appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			resources.ApplyResources(appearance1, StringTable.Get("17"));
			resources.ApplyResources(appearance1.FontData, StringTable.Get("18"));
			appearance1.ForceApplyResources = StringTable.Get("19");
			this.gridProducts.DisplayLayout.Appearance = appearance1;
			this.gridProducts.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.gridProducts.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.gridProducts.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			this.gridProducts.DisplayLayout.ColumnChooserEnabled = Infragistics.Win.DefaultableBoolean.False;
			appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance2.BorderColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance2, StringTable.Get("20"));
			resources.ApplyResources(appearance2.FontData, StringTable.Get("21"));
			appearance2.ForceApplyResources = StringTable.Get("22");
			this.gridProducts.DisplayLayout.GroupByBox.Appearance = appearance2;
			appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
			resources.ApplyResources(appearance3, StringTable.Get("23"));
			resources.ApplyResources(appearance3.FontData, StringTable.Get("24"));
			appearance3.ForceApplyResources = StringTable.Get("25");
			this.gridProducts.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
			this.gridProducts.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance4.BackColor2 = System.Drawing.SystemColors.Control;
			appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
			appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
			resources.ApplyResources(appearance4, StringTable.Get("26"));
			resources.ApplyResources(appearance4.FontData, StringTable.Get("27"));
			appearance4.ForceApplyResources = StringTable.Get("28");
			this.gridProducts.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
			this.gridProducts.DisplayLayout.MaxColScrollRegions = 1;
			this.gridProducts.DisplayLayout.MaxRowScrollRegions = 1;
			appearance5.BackColor = System.Drawing.SystemColors.Window;
			appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(appearance5, StringTable.Get("29"));
			resources.ApplyResources(appearance5.FontData, StringTable.Get("30"));
			appearance5.ForceApplyResources = StringTable.Get("31");
			this.gridProducts.DisplayLayout.Override.ActiveCellAppearance = appearance5;
			appearance6.BackColor = System.Drawing.SystemColors.Highlight;
			appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
			resources.ApplyResources(appearance6, StringTable.Get("32"));
			resources.ApplyResources(appearance6.FontData, StringTable.Get("33"));
			appearance6.ForceApplyResources = StringTable.Get("34");
			this.gridProducts.DisplayLayout.Override.ActiveRowAppearance = appearance6;
			this.gridProducts.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.gridProducts.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance7.BackColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance7, StringTable.Get("35"));
			resources.ApplyResources(appearance7.FontData, StringTable.Get("36"));
			appearance7.ForceApplyResources = StringTable.Get("37");
			this.gridProducts.DisplayLayout.Override.CardAreaAppearance = appearance7;
			appearance8.BorderColor = System.Drawing.Color.Silver;
			appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			resources.ApplyResources(appearance8, StringTable.Get("38"));
			resources.ApplyResources(appearance8.FontData, StringTable.Get("39"));
			appearance8.ForceApplyResources = StringTable.Get("40");
			this.gridProducts.DisplayLayout.Override.CellAppearance = appearance8;
			this.gridProducts.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.gridProducts.DisplayLayout.Override.CellPadding = 0;
			appearance9.BackColor = System.Drawing.SystemColors.Control;
			appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
			appearance9.BorderColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance9, StringTable.Get("41"));
			resources.ApplyResources(appearance9.FontData, StringTable.Get("42"));
			appearance9.ForceApplyResources = StringTable.Get("43");
			this.gridProducts.DisplayLayout.Override.GroupByRowAppearance = appearance9;
			resources.ApplyResources(appearance10, StringTable.Get("44"));
			resources.ApplyResources(appearance10.FontData, StringTable.Get("45"));
			appearance10.ForceApplyResources = StringTable.Get("46");
			this.gridProducts.DisplayLayout.Override.HeaderAppearance = appearance10;
			this.gridProducts.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.gridProducts.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance11.BackColor = System.Drawing.SystemColors.Window;
			appearance11.BorderColor = System.Drawing.Color.Silver;
			resources.ApplyResources(appearance11, StringTable.Get("47"));
			resources.ApplyResources(appearance11.FontData, StringTable.Get("48"));
			appearance11.ForceApplyResources = StringTable.Get("49");
			this.gridProducts.DisplayLayout.Override.RowAppearance = appearance11;
			this.gridProducts.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
			resources.ApplyResources(appearance12, StringTable.Get("50"));
			resources.ApplyResources(appearance12.FontData, StringTable.Get("51"));
			appearance12.ForceApplyResources = StringTable.Get("52");
			this.gridProducts.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
			this.gridProducts.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.gridProducts.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.gridProducts.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			resources.ApplyResources(this.gridProducts, StringTable.Get("53"));
			this.gridProducts.Name = StringTable.Get("54");
			this.gridProducts.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.OnPreSelectGridInitializeLayout);
			this.gridProducts.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.OnGridCellUpdate);
			// 
			// labelCompanyOrCountry
			// 
			resources.ApplyResources(this.labelCompanyOrCountry, StringTable.Get("55"));
			this.labelCompanyOrCountry.Name = StringTable.Get("56");
			// 
			// toolStripProducts
			// 
			this.toolStripProducts.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.toolStripProducts, StringTable.Get("57"));
			this.toolStripProducts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStripProducts.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripButtonSelectAll,
			this.toolStripButtonDeselectAll});
			this.toolStripProducts.Name = StringTable.Get("58");
			// 
			// toolStripButtonSelectAll
			// 
			this.toolStripButtonSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonSelectAll.Image = Images.favoriten_hinzufuegen;
			resources.ApplyResources(this.toolStripButtonSelectAll, StringTable.Get("59"));
			this.toolStripButtonSelectAll.Name = StringTable.Get("60");
			this.toolStripButtonSelectAll.Click += new System.EventHandler(this.OnSelectAllClick);
			// 
			// toolStripButtonDeselectAll
			// 
			this.toolStripButtonDeselectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonDeselectAll.Image = Images.favoriten_loeschen;
			resources.ApplyResources(this.toolStripButtonDeselectAll, StringTable.Get("61"));
			this.toolStripButtonDeselectAll.Name = StringTable.Get("62");
			this.toolStripButtonDeselectAll.Click += new System.EventHandler(this.OnDeselectAllClick);
			// 
			// comboBoxProductType
			// 
			resources.ApplyResources(this.comboBoxProductType, StringTable.Get("63"));
			this.comboBoxProductType.FormattingEnabled = true;
			this.comboBoxProductType.Name = StringTable.Get("64");
			this.comboBoxProductType.SelectedIndexChanged += new System.EventHandler(this.OnProductTypeChanged);
			// 
			// labelProductType
			// 
			resources.ApplyResources(this.labelProductType, StringTable.Get("65"));
			this.labelProductType.Name = StringTable.Get("66");
			// 
			// groupBoxFavorites
			// 
			this.groupBoxFavorites.Controls.Add(this.tableLayoutPanelFavorites);
			resources.ApplyResources(this.groupBoxFavorites, StringTable.Get("67"));
			this.groupBoxFavorites.Name = StringTable.Get("68");
			// 
			// tableLayoutPanelFavorites
			// 
			resources.ApplyResources(this.tableLayoutPanelFavorites, StringTable.Get("69"));
			this.tableLayoutPanelFavorites.Controls.Add(this.gridFavorites, 1, 2);
			this.tableLayoutPanelFavorites.Controls.Add(this.toolStripFavorites, 1, 1);
			this.tableLayoutPanelFavorites.Name = StringTable.Get("70");
			// 
			// gridFavorites
			// 
			appearance13.BackColor = System.Drawing.SystemColors.Window;
			appearance13.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			resources.ApplyResources(appearance13, StringTable.Get("71"));
			resources.ApplyResources(appearance13.FontData, StringTable.Get("72"));
			appearance13.ForceApplyResources = StringTable.Get("73");
			this.gridFavorites.DisplayLayout.Appearance = appearance13;
			this.gridFavorites.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.gridFavorites.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance14.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance14.BorderColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance14, StringTable.Get("74"));
			resources.ApplyResources(appearance14.FontData, StringTable.Get("75"));
			appearance14.ForceApplyResources = StringTable.Get("76");
			this.gridFavorites.DisplayLayout.GroupByBox.Appearance = appearance14;
			appearance15.ForeColor = System.Drawing.SystemColors.GrayText;
			resources.ApplyResources(appearance15, StringTable.Get("77"));
			resources.ApplyResources(appearance15.FontData, StringTable.Get("78"));
			appearance15.ForceApplyResources = StringTable.Get("79");
			this.gridFavorites.DisplayLayout.GroupByBox.BandLabelAppearance = appearance15;
			this.gridFavorites.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance16.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance16.BackColor2 = System.Drawing.SystemColors.Control;
			appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
			appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
			resources.ApplyResources(appearance16, StringTable.Get("80"));
			resources.ApplyResources(appearance16.FontData, StringTable.Get("81"));
			appearance16.ForceApplyResources = StringTable.Get("82");
			this.gridFavorites.DisplayLayout.GroupByBox.PromptAppearance = appearance16;
			this.gridFavorites.DisplayLayout.MaxColScrollRegions = 1;
			this.gridFavorites.DisplayLayout.MaxRowScrollRegions = 1;
			appearance17.BackColor = System.Drawing.SystemColors.Window;
			appearance17.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(appearance17, StringTable.Get("83"));
			resources.ApplyResources(appearance17.FontData, StringTable.Get("84"));
			appearance17.ForceApplyResources = StringTable.Get("85");
			this.gridFavorites.DisplayLayout.Override.ActiveCellAppearance = appearance17;
			appearance18.BackColor = System.Drawing.SystemColors.Highlight;
			appearance18.ForeColor = System.Drawing.SystemColors.HighlightText;
			resources.ApplyResources(appearance18, StringTable.Get("86"));
			resources.ApplyResources(appearance18.FontData, StringTable.Get("87"));
			appearance18.ForceApplyResources = StringTable.Get("88");
			this.gridFavorites.DisplayLayout.Override.ActiveRowAppearance = appearance18;
			this.gridFavorites.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.gridFavorites.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance19.BackColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance19, StringTable.Get("89"));
			resources.ApplyResources(appearance19.FontData, StringTable.Get("90"));
			appearance19.ForceApplyResources = StringTable.Get("91");
			this.gridFavorites.DisplayLayout.Override.CardAreaAppearance = appearance19;
			appearance20.BorderColor = System.Drawing.Color.Silver;
			appearance20.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			resources.ApplyResources(appearance20, StringTable.Get("92"));
			resources.ApplyResources(appearance20.FontData, StringTable.Get("93"));
			appearance20.ForceApplyResources = StringTable.Get("94");
			this.gridFavorites.DisplayLayout.Override.CellAppearance = appearance20;
			this.gridFavorites.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.gridFavorites.DisplayLayout.Override.CellPadding = 0;
			appearance21.BackColor = System.Drawing.SystemColors.Control;
			appearance21.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance21.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical;
			appearance21.BorderColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance21, StringTable.Get("95"));
			resources.ApplyResources(appearance21.FontData, StringTable.Get("96"));
			appearance21.ForceApplyResources = StringTable.Get("97");
			this.gridFavorites.DisplayLayout.Override.GroupByRowAppearance = appearance21;
			resources.ApplyResources(appearance22, StringTable.Get("98"));
			resources.ApplyResources(appearance22.FontData, StringTable.Get("99"));
			appearance22.ForceApplyResources = StringTable.Get("100");
			this.gridFavorites.DisplayLayout.Override.HeaderAppearance = appearance22;
			this.gridFavorites.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.gridFavorites.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance23.BackColor = System.Drawing.SystemColors.Window;
			appearance23.BorderColor = System.Drawing.Color.Silver;
			resources.ApplyResources(appearance23, StringTable.Get("101"));
			resources.ApplyResources(appearance23.FontData, StringTable.Get("102"));
			appearance23.ForceApplyResources = StringTable.Get("103");
			this.gridFavorites.DisplayLayout.Override.RowAppearance = appearance23;
			this.gridFavorites.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			appearance24.BackColor = System.Drawing.SystemColors.ControlLight;
			resources.ApplyResources(appearance24, StringTable.Get("104"));
			resources.ApplyResources(appearance24.FontData, StringTable.Get("105"));
			appearance24.ForceApplyResources = StringTable.Get("106");
			this.gridFavorites.DisplayLayout.Override.TemplateAddRowAppearance = appearance24;
			this.gridFavorites.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.gridFavorites.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.gridFavorites.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
			resources.ApplyResources(this.gridFavorites, StringTable.Get("107"));
			this.gridFavorites.Name = StringTable.Get("108");
			this.gridFavorites.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.OnSelectedGridInitializeLayout);
			this.gridFavorites.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.OnGridCellUpdate);
			// 
			// toolStripFavorites
			// 
			this.toolStripFavorites.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.toolStripFavorites, StringTable.Get("109"));
			this.toolStripFavorites.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStripFavorites.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.toolStripButtonSelectAllFavorites,
			this.toolStripButtonDeselectAllFavorites});
			this.toolStripFavorites.Name = StringTable.Get("110");
			// 
			// toolStripButtonSelectAllFavorites
			// 
			this.toolStripButtonSelectAllFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonSelectAllFavorites.Image = Images.favoriten_hinzufuegen;
			resources.ApplyResources(this.toolStripButtonSelectAllFavorites, StringTable.Get("111"));
			this.toolStripButtonSelectAllFavorites.Name = StringTable.Get("112");
			this.toolStripButtonSelectAllFavorites.Click += new System.EventHandler(this.OnSelectAllFavoritesClick);
			// 
			// toolStripButtonDeselectAllFavorites
			// 
			this.toolStripButtonDeselectAllFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripButtonDeselectAllFavorites.Image = Images.favoriten_loeschen;
			resources.ApplyResources(this.toolStripButtonDeselectAllFavorites, StringTable.Get("113"));
			this.toolStripButtonDeselectAllFavorites.Name = StringTable.Get("114");
			this.toolStripButtonDeselectAllFavorites.Click += new System.EventHandler(this.OnDeselectAllFavoritesClick);
			// 
			// panelButtons
			// 
			resources.ApplyResources(this.panelButtons, StringTable.Get("115"));
			this.tableLayoutPanelMain.SetColumnSpan(this.panelButtons, 3);
			this.panelButtons.Controls.Add(this.buttonHelp);
			this.panelButtons.Controls.Add(this.buttonCancel);
			this.panelButtons.Controls.Add(this.buttonOk);
			this.panelButtons.Name = StringTable.Get("116");
			// 
			// buttonHelp
			// 
			resources.ApplyResources(this.buttonHelp, StringTable.Get("117"));
			this.buttonHelp.Image = Images.help;
			this.buttonHelp.Name = StringTable.Get("118");
			this.buttonHelp.UseVisualStyleBackColor = true;
			// 
			// buttonCancel
			// 
			resources.ApplyResources(this.buttonCancel, StringTable.Get("119"));
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Name = StringTable.Get("120");
			this.buttonCancel.UseVisualStyleBackColor = true;
			// 
			// buttonOk
			// 
			resources.ApplyResources(this.buttonOk, StringTable.Get("121"));
			this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOk.Name = StringTable.Get("122");
			this.buttonOk.UseVisualStyleBackColor = true;
			this.buttonOk.Click += new System.EventHandler(this.OnOkClick);
			// 
			// toolStripHeader
			// 
			this.toolStripHeader.CanOverflow = false;
			resources.ApplyResources(this.toolStripHeader, StringTable.Get("123"));
			this.toolStripHeader.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStripHeader.Name = StringTable.Get("124");
			// 
			// FormConfigureFavorites
			// 
			resources.ApplyResources(this, StringTable.Get("125"));
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.HighlightText;
			this.Controls.Add(this.tableLayoutPanelMain);
			this.Name = StringTable.Get("126");
			this.tableLayoutPanelMain.ResumeLayout(false);
			this.tableLayoutPanelContent.ResumeLayout(false);
			this.tableLayoutPanelContent.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxProducts)).EndInit();
			this.groupBoxProducts.ResumeLayout(false);
			this.tableLayoutPanelProducts.ResumeLayout(false);
			this.tableLayoutPanelProducts.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.gridProducts)).EndInit();
			this.toolStripProducts.ResumeLayout(false);
			this.toolStripProducts.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.groupBoxFavorites)).EndInit();
			this.groupBoxFavorites.ResumeLayout(false);
			this.tableLayoutPanelFavorites.ResumeLayout(false);
			this.tableLayoutPanelFavorites.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.gridFavorites)).EndInit();
			this.toolStripFavorites.ResumeLayout(false);
			this.toolStripFavorites.PerformLayout();
			this.panelButtons.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion

		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
		private System.Windows.Forms.Panel panelButtons;
		private System.Windows.Forms.Button buttonHelp;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelContent;
		private System.Windows.Forms.ComboBox comboBoxProductType;
		private System.Windows.Forms.Label labelProductType;
		private Infragistics.Win.Misc.UltraGroupBox groupBoxProducts;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelProducts;
		private System.Windows.Forms.ComboBox comboBoxCompanyOrCountry;
		private Infragistics.Win.UltraWinGrid.UltraGrid gridProducts;
		private System.Windows.Forms.Label labelCompanyOrCountry;
		private System.Windows.Forms.ToolStrip toolStripProducts;
		private System.Windows.Forms.ToolStripButton toolStripButtonSelectAll;
		private System.Windows.Forms.ToolStripButton toolStripButtonDeselectAll;
		private Infragistics.Win.Misc.UltraGroupBox groupBoxFavorites;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanelFavorites;
		private Infragistics.Win.UltraWinGrid.UltraGrid gridFavorites;
		private System.Windows.Forms.ToolStrip toolStripFavorites;
		private System.Windows.Forms.ToolStripButton toolStripButtonSelectAllFavorites;
		private System.Windows.Forms.ToolStripButton toolStripButtonDeselectAllFavorites;
		private System.Windows.Forms.ToolStrip toolStripHeader;
	}
}
