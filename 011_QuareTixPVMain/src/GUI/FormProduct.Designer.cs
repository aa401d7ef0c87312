using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinTree;

namespace QuareTix.PV.Main.GUI {
	partial class FormProduct {
		/// <summary>
		/// Erforderliche Designervariable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		#region Windows Form Designer generated code

		/// <summary>
		/// Erforderliche Methode für die Designerunterstützung.
		/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormProduct));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
			this.splitContainer = new System.Windows.Forms.SplitContainer();
			this.tableLayoutPanel7 = new System.Windows.Forms.TableLayoutPanel();
			this.tsTreeNodeTools = new System.Windows.Forms.ToolStrip();
			this.btnMoveToFavorites = new System.Windows.Forms.ToolStripButton();
			this.btnRemoveFromfavorites = new System.Windows.Forms.ToolStripButton();
			this.UltraTreeBetreiber = new Infragistics.Win.UltraWinTree.UltraTree();
			this.icmTreeNodeTools = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.icmAddCompanyToFavorites = new System.Windows.Forms.ToolStripMenuItem();
			this.icmRemoveCompanyFromFavorites = new System.Windows.Forms.ToolStripMenuItem();
			this.tableLayoutPanel6 = new System.Windows.Forms.TableLayoutPanel();
			this.tableLayoutPanel15 = new System.Windows.Forms.TableLayoutPanel();
			this.chbWithNotAvailable = new System.Windows.Forms.CheckBox();
			this.chbOnlyUser = new System.Windows.Forms.CheckBox();
			this.chbCrcSelection = new System.Windows.Forms.CheckBox();
			this.lbSpacer = new System.Windows.Forms.Label();
			this.GridGridBetreiber = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.icmGridGridBetreiber = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.icmNewProduct = new System.Windows.Forms.ToolStripMenuItem();
			this.icmEditProduct = new System.Windows.Forms.ToolStripMenuItem();
			this.icmCopyProduct = new System.Windows.Forms.ToolStripMenuItem();
			this.icmDeleteCategory = new System.Windows.Forms.ToolStripMenuItem();
			this.icmMoveToFavorites = new System.Windows.Forms.ToolStripMenuItem();
			this.icmRemoveProductFromFavorites = new System.Windows.Forms.ToolStripMenuItem();
			this.tsTableTools = new System.Windows.Forms.ToolStrip();
			this.btnNewCategory = new System.Windows.Forms.ToolStripButton();
			this.btnEditProduct = new System.Windows.Forms.ToolStripButton();
			this.btnCopyProduct = new System.Windows.Forms.ToolStripButton();
			this.btnDeleteCategory = new System.Windows.Forms.ToolStripButton();
			this.tslTableToolsSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.btnColumnChooser = new System.Windows.Forms.ToolStripButton();
			this.tslTableToolsSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.uNAddProductToFavorites = new System.Windows.Forms.ToolStripButton();
			this.uNRemoveProductFromFavorites = new System.Windows.Forms.ToolStripButton();
			this.tslSeparator = new System.Windows.Forms.ToolStripSeparator();
			this.lbSearch = new System.Windows.Forms.ToolStripLabel();
			this.txtSearch = new System.Windows.Forms.ToolStripTextBox();
			this.lbSolSelect = new System.Windows.Forms.ToolStripLabel();
			this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnHelp = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnRemove = new System.Windows.Forms.Button();
			this.btnAdd = new System.Windows.Forms.Button();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
			this.splitContainer.Panel1.SuspendLayout();
			this.splitContainer.Panel2.SuspendLayout();
			this.splitContainer.SuspendLayout();
			this.tableLayoutPanel7.SuspendLayout();
			this.tsTreeNodeTools.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.UltraTreeBetreiber)).BeginInit();
			this.icmTreeNodeTools.SuspendLayout();
			this.tableLayoutPanel6.SuspendLayout();
			this.tableLayoutPanel15.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.GridGridBetreiber)).BeginInit();
			this.icmGridGridBetreiber.SuspendLayout();
			this.tsTableTools.SuspendLayout();
			this.tableLayoutPanel2.SuspendLayout();
			this.pnlButtons.SuspendLayout();
			this.SuspendLayout();
			// 
			// splitContainer
			// 
			resources.ApplyResources(this.splitContainer, "splitContainer");
			this.splitContainer.Name = "splitContainer";
			// 
			// splitContainer.Panel1
			// 
			this.splitContainer.Panel1.Controls.Add(this.tableLayoutPanel7);
			// 
			// splitContainer.Panel2
			// 
			this.splitContainer.Panel2.Controls.Add(this.tableLayoutPanel6);
			// 
			// tableLayoutPanel7
			// 
			resources.ApplyResources(this.tableLayoutPanel7, "tableLayoutPanel7");
			this.tableLayoutPanel7.Controls.Add(this.tsTreeNodeTools, 0, 0);
			this.tableLayoutPanel7.Controls.Add(this.UltraTreeBetreiber, 0, 1);
			this.tableLayoutPanel7.Name = "tableLayoutPanel7";
			// 
			// tsTreeNodeTools
			// 
			this.tsTreeNodeTools.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.tsTreeNodeTools, "tsTreeNodeTools");
			this.tsTreeNodeTools.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnMoveToFavorites,
            this.btnRemoveFromfavorites});
			this.tsTreeNodeTools.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
			this.tsTreeNodeTools.Name = "tsTreeNodeTools";
			this.tsTreeNodeTools.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
			// 
			// btnMoveToFavorites
			// 
			this.btnMoveToFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnMoveToFavorites.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
			resources.ApplyResources(this.btnMoveToFavorites, "btnMoveToFavorites");
			this.btnMoveToFavorites.Name = "btnMoveToFavorites";
			this.btnMoveToFavorites.Click += new System.EventHandler(this.CopyCompanyToFavorites_Click);
			// 
			// btnRemoveFromfavorites
			// 
			this.btnRemoveFromfavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnRemoveFromfavorites.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
			resources.ApplyResources(this.btnRemoveFromfavorites, "btnRemoveFromfavorites");
			this.btnRemoveFromfavorites.Name = "btnRemoveFromfavorites";
			this.btnRemoveFromfavorites.Click += new System.EventHandler(this.FavorisierterBetreiber_Click);
			// 
			// UltraTreeBetreiber
			// 
			this.UltraTreeBetreiber.ContextMenuStrip = this.icmTreeNodeTools;
			resources.ApplyResources(this.UltraTreeBetreiber, "UltraTreeBetreiber");
			this.UltraTreeBetreiber.HideSelection = false;
			this.UltraTreeBetreiber.Name = "UltraTreeBetreiber";
			this.UltraTreeBetreiber.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.UltraTreeBetreiber_AfterSelect);
			// 
			// icmTreeNodeTools
			// 
			this.icmTreeNodeTools.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.icmAddCompanyToFavorites,
            this.icmRemoveCompanyFromFavorites});
			this.icmTreeNodeTools.Name = "contextMenuStrip";
			resources.ApplyResources(this.icmTreeNodeTools, "icmTreeNodeTools");
			// 
			// icmAddCompanyToFavorites
			// 
			this.icmAddCompanyToFavorites.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
			this.icmAddCompanyToFavorites.Name = "icmAddCompanyToFavorites";
			resources.ApplyResources(this.icmAddCompanyToFavorites, "icmAddCompanyToFavorites");
			this.icmAddCompanyToFavorites.Click += new System.EventHandler(this.icmAddCompanyToFavorites_Click);
			// 
			// icmRemoveCompanyFromFavorites
			// 
			this.icmRemoveCompanyFromFavorites.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
			this.icmRemoveCompanyFromFavorites.Name = "icmRemoveCompanyFromFavorites";
			resources.ApplyResources(this.icmRemoveCompanyFromFavorites, "icmRemoveCompanyFromFavorites");
			this.icmRemoveCompanyFromFavorites.Click += new System.EventHandler(this.icmRemoveCompanyFromFavorites_Click);
			// 
			// tableLayoutPanel6
			// 
			resources.ApplyResources(this.tableLayoutPanel6, "tableLayoutPanel6");
			this.tableLayoutPanel6.Controls.Add(this.tableLayoutPanel15, 0, 2);
			this.tableLayoutPanel6.Controls.Add(this.GridGridBetreiber, 0, 1);
			this.tableLayoutPanel6.Controls.Add(this.tsTableTools, 0, 0);
			this.tableLayoutPanel6.Name = "tableLayoutPanel6";
			// 
			// tableLayoutPanel15
			// 
			resources.ApplyResources(this.tableLayoutPanel15, "tableLayoutPanel15");
			this.tableLayoutPanel15.Controls.Add(this.chbWithNotAvailable, 1, 0);
			this.tableLayoutPanel15.Controls.Add(this.chbOnlyUser, 0, 0);
			this.tableLayoutPanel15.Controls.Add(this.chbCrcSelection, 0, 1);
			this.tableLayoutPanel15.Controls.Add(this.lbSpacer, 2, 0);
			this.tableLayoutPanel15.Name = "tableLayoutPanel15";
			// 
			// chbWithNotAvailable
			// 
			resources.ApplyResources(this.chbWithNotAvailable, "chbWithNotAvailable");
			this.chbWithNotAvailable.Name = "chbWithNotAvailable";
			this.chbWithNotAvailable.UseVisualStyleBackColor = true;
			this.chbWithNotAvailable.Click += new System.EventHandler(this.CheckBox2_Click);
			// 
			// chbOnlyUser
			// 
			resources.ApplyResources(this.chbOnlyUser, "chbOnlyUser");
			this.chbOnlyUser.Name = "chbOnlyUser";
			this.chbOnlyUser.UseVisualStyleBackColor = true;
			this.chbOnlyUser.Click += new System.EventHandler(this.CheckBoxOnlyUserDefinied_Click);
			// 
			// chbCrcSelection
			// 
			resources.ApplyResources(this.chbCrcSelection, "chbCrcSelection");
			this.tableLayoutPanel15.SetColumnSpan(this.chbCrcSelection, 3);
			this.chbCrcSelection.Name = "chbCrcSelection";
			this.chbCrcSelection.UseVisualStyleBackColor = true;
			this.chbCrcSelection.Click += new System.EventHandler(this.CheckBoxOnlyCrcValidProducts_Click);
			// 
			// lbSpacer
			// 
			resources.ApplyResources(this.lbSpacer, "lbSpacer");
			this.lbSpacer.Name = "lbSpacer";
			// 
			// GridGridBetreiber
			// 
			this.GridGridBetreiber.ContextMenuStrip = this.icmGridGridBetreiber;
			appearance1.BackColor = System.Drawing.SystemColors.Window;
			appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			resources.ApplyResources(appearance1, "appearance1");
			resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
			appearance1.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Appearance = appearance1;
			this.GridGridBetreiber.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.GridGridBetreiber.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.GridGridBetreiber.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance20.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance20.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance20.BorderColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance20, "appearance20");
			resources.ApplyResources(appearance20.FontData, "appearance20.FontData");
			appearance20.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.GroupByBox.Appearance = appearance20;
			appearance15.ForeColor = System.Drawing.SystemColors.GrayText;
			resources.ApplyResources(appearance15, "appearance15");
			resources.ApplyResources(appearance15.FontData, "appearance15.FontData");
			appearance15.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.GroupByBox.BandLabelAppearance = appearance15;
			this.GridGridBetreiber.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance16.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance16.BackColor2 = System.Drawing.SystemColors.Control;
			appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
			resources.ApplyResources(appearance16, "appearance16");
			resources.ApplyResources(appearance16.FontData, "appearance16.FontData");
			appearance16.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.GroupByBox.PromptAppearance = appearance16;
			this.GridGridBetreiber.DisplayLayout.MaxColScrollRegions = 1;
			this.GridGridBetreiber.DisplayLayout.MaxRowScrollRegions = 1;
			appearance17.BackColor = System.Drawing.SystemColors.Window;
			appearance17.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(appearance17, "appearance17");
			resources.ApplyResources(appearance17.FontData, "appearance17.FontData");
			appearance17.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Override.ActiveCellAppearance = appearance17;
			appearance18.BackColor = System.Drawing.SystemColors.GradientActiveCaption;
			appearance18.ForeColor = System.Drawing.SystemColors.HighlightText;
			resources.ApplyResources(appearance18, "appearance18");
			resources.ApplyResources(appearance18.FontData, "appearance18.FontData");
			appearance18.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Override.ActiveRowAppearance = appearance18;
			this.GridGridBetreiber.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
			this.GridGridBetreiber.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.GridGridBetreiber.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.GridGridBetreiber.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
			this.GridGridBetreiber.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.GridGridBetreiber.DisplayLayout.Override.BorderStyleTemplateAddRow = Infragistics.Win.UIElementBorderStyle.None;
			appearance2.BackColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance2, "appearance2");
			resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
			appearance2.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Override.CardAreaAppearance = appearance2;
			appearance3.BorderColor = System.Drawing.Color.LightGray;
			appearance3.TextTrimming = Infragistics.Win.TextTrimming.Word;
			resources.ApplyResources(appearance3, "appearance3");
			resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
			appearance3.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Override.CellAppearance = appearance3;
			this.GridGridBetreiber.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
			this.GridGridBetreiber.DisplayLayout.Override.CellPadding = 0;
			appearance4.BackColor = System.Drawing.SystemColors.Control;
			appearance4.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance4.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance4.BorderColor = System.Drawing.SystemColors.Window;
			resources.ApplyResources(appearance4, "appearance4");
			resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
			appearance4.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Override.GroupByRowAppearance = appearance4;
			this.GridGridBetreiber.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
			this.GridGridBetreiber.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
			appearance5.BackColor = System.Drawing.SystemColors.Window;
			appearance5.BorderColor = System.Drawing.Color.Silver;
			resources.ApplyResources(appearance5, "appearance5");
			resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
			appearance5.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Override.RowAppearance = appearance5;
			this.GridGridBetreiber.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
			this.GridGridBetreiber.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.GridGridBetreiber.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.GridGridBetreiber.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
			appearance21.BackColor = System.Drawing.SystemColors.ControlLight;
			resources.ApplyResources(appearance21, "appearance21");
			resources.ApplyResources(appearance21.FontData, "appearance21.FontData");
			appearance21.ForceApplyResources = "";
			this.GridGridBetreiber.DisplayLayout.Override.TemplateAddRowAppearance = appearance21;
			this.GridGridBetreiber.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.GridGridBetreiber.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			resources.ApplyResources(this.GridGridBetreiber, "GridGridBetreiber");
			this.GridGridBetreiber.Name = "GridGridBetreiber";
			this.GridGridBetreiber.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
			this.GridGridBetreiber.AfterCellActivate += new System.EventHandler(this.UltraGridBetreiber_AfterCellActivate);
			this.GridGridBetreiber.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.UltraGridBetreiber_InitializeLayout);
			this.GridGridBetreiber.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.UltraGridBetreiber_CellChange);
			this.GridGridBetreiber.AfterSelectChange += new Infragistics.Win.UltraWinGrid.AfterSelectChangeEventHandler(this.UltraGridBetreiber_AfterSelectChange);
			this.GridGridBetreiber.DoubleClickCell += new Infragistics.Win.UltraWinGrid.DoubleClickCellEventHandler(this.GridGridBetreiber_DoubleClickCell);
			this.GridGridBetreiber.BeforeColumnChooserDisplayed += new Infragistics.Win.UltraWinGrid.BeforeColumnChooserDisplayedEventHandler(this.BeforeColumnChooserDisplayed);
			this.GridGridBetreiber.MouseDown += new System.Windows.Forms.MouseEventHandler(this.ultraGrid_MouseDown);
			// 
			// icmGridGridBetreiber
			// 
			this.icmGridGridBetreiber.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.icmNewProduct,
            this.icmEditProduct,
            this.icmCopyProduct,
            this.icmDeleteCategory,
            this.icmMoveToFavorites,
            this.icmRemoveProductFromFavorites});
			this.icmGridGridBetreiber.Name = "contextMenuStrip1";
			resources.ApplyResources(this.icmGridGridBetreiber, "icmGridGridBetreiber");
			// 
			// icmNewProduct
			// 
			this.icmNewProduct.Image = global::QuareTix.PV.Main.Images.neu;
			this.icmNewProduct.Name = "icmNewProduct";
			resources.ApplyResources(this.icmNewProduct, "icmNewProduct");
			this.icmNewProduct.Click += new System.EventHandler(this.NewProduct_Click);
			// 
			// icmEditProduct
			// 
			this.icmEditProduct.Image = global::QuareTix.PV.Main.Images.bearbeiten;
			this.icmEditProduct.Name = "icmEditProduct";
			resources.ApplyResources(this.icmEditProduct, "icmEditProduct");
			this.icmEditProduct.Click += new System.EventHandler(this.EditProduct_Click);
			// 
			// icmCopyProduct
			// 
			this.icmCopyProduct.Image = global::QuareTix.PV.Main.Images.kopieren;
			this.icmCopyProduct.Name = "icmCopyProduct";
			resources.ApplyResources(this.icmCopyProduct, "icmCopyProduct");
			this.icmCopyProduct.Click += new System.EventHandler(this.icmCopyProduct_Click);
			// 
			// icmDeleteCategory
			// 
			this.icmDeleteCategory.Image = global::QuareTix.PV.Main.Images.loeschen;
			this.icmDeleteCategory.Name = "icmDeleteCategory";
			resources.ApplyResources(this.icmDeleteCategory, "icmDeleteCategory");
			this.icmDeleteCategory.Click += new System.EventHandler(this.DeleteProduct_Click);
			// 
			// icmMoveToFavorites
			// 
			this.icmMoveToFavorites.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
			this.icmMoveToFavorites.Name = "icmMoveToFavorites";
			resources.ApplyResources(this.icmMoveToFavorites, "icmMoveToFavorites");
			this.icmMoveToFavorites.Click += new System.EventHandler(this.MoveProductToFavorite_Click);
			// 
			// icmRemoveProductFromFavorites
			// 
			this.icmRemoveProductFromFavorites.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
			this.icmRemoveProductFromFavorites.Name = "icmRemoveProductFromFavorites";
			resources.ApplyResources(this.icmRemoveProductFromFavorites, "icmRemoveProductFromFavorites");
			this.icmRemoveProductFromFavorites.Click += new System.EventHandler(this.icmRemoveProductFromFavorites_Click);
			// 
			// tsTableTools
			// 
			this.tsTableTools.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.tsTableTools, "tsTableTools");
			this.tsTableTools.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnNewCategory,
            this.btnEditProduct,
            this.btnCopyProduct,
            this.btnDeleteCategory,
            this.tslTableToolsSeparator1,
            this.btnColumnChooser,
            this.tslTableToolsSeparator2,
            this.uNAddProductToFavorites,
            this.uNRemoveProductFromFavorites,
            this.tslSeparator,
            this.lbSearch,
            this.txtSearch,
            this.lbSolSelect});
			this.tsTableTools.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
			this.tsTableTools.Name = "tsTableTools";
			this.tsTableTools.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
			// 
			// btnNewCategory
			// 
			this.btnNewCategory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnNewCategory.Image = global::QuareTix.PV.Main.Images.neu;
			resources.ApplyResources(this.btnNewCategory, "btnNewCategory");
			this.btnNewCategory.Name = "btnNewCategory";
			this.btnNewCategory.Tag = "Kategorie";
			this.btnNewCategory.Click += new System.EventHandler(this.btnNew_Click);
			// 
			// btnEditProduct
			// 
			this.btnEditProduct.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnEditProduct.Image = global::QuareTix.PV.Main.Images.bearbeiten;
			resources.ApplyResources(this.btnEditProduct, "btnEditProduct");
			this.btnEditProduct.Name = "btnEditProduct";
			this.btnEditProduct.Click += new System.EventHandler(this.btnEdit_Click);
			// 
			// btnCopyProduct
			// 
			this.btnCopyProduct.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnCopyProduct.Image = global::QuareTix.PV.Main.Images.kopieren;
			resources.ApplyResources(this.btnCopyProduct, "btnCopyProduct");
			this.btnCopyProduct.Name = "btnCopyProduct";
			this.btnCopyProduct.Click += new System.EventHandler(this.CopyProduct_Click);
			// 
			// btnDeleteCategory
			// 
			this.btnDeleteCategory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnDeleteCategory.Image = global::QuareTix.PV.Main.Images.loeschen;
			resources.ApplyResources(this.btnDeleteCategory, "btnDeleteCategory");
			this.btnDeleteCategory.Name = "btnDeleteCategory";
			this.btnDeleteCategory.Click += new System.EventHandler(this.btnDelete_Click);
			// 
			// tslTableToolsSeparator1
			// 
			this.tslTableToolsSeparator1.Name = "tslTableToolsSeparator1";
			resources.ApplyResources(this.tslTableToolsSeparator1, "tslTableToolsSeparator1");
			// 
			// btnColumnChooser
			// 
			this.btnColumnChooser.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.btnColumnChooser.Image = global::QuareTix.PV.Main.Images.spalten_auswaehlen;
			resources.ApplyResources(this.btnColumnChooser, "btnColumnChooser");
			this.btnColumnChooser.Name = "btnColumnChooser";
			this.btnColumnChooser.Click += new System.EventHandler(this.ColumnChooser_Click);
			// 
			// tslTableToolsSeparator2
			// 
			this.tslTableToolsSeparator2.Name = "tslTableToolsSeparator2";
			resources.ApplyResources(this.tslTableToolsSeparator2, "tslTableToolsSeparator2");
			// 
			// uNAddProductToFavorites
			// 
			this.uNAddProductToFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.uNAddProductToFavorites.Image = global::QuareTix.PV.Main.Images.favoriten_hinzufuegen;
			resources.ApplyResources(this.uNAddProductToFavorites, "uNAddProductToFavorites");
			this.uNAddProductToFavorites.Name = "uNAddProductToFavorites";
			this.uNAddProductToFavorites.Click += new System.EventHandler(this.moveCompanyToFavorites_Click);
			// 
			// uNRemoveProductFromFavorites
			// 
			this.uNRemoveProductFromFavorites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.uNRemoveProductFromFavorites.Image = global::QuareTix.PV.Main.Images.favoriten_loeschen;
			resources.ApplyResources(this.uNRemoveProductFromFavorites, "uNRemoveProductFromFavorites");
			this.uNRemoveProductFromFavorites.Name = "uNRemoveProductFromFavorites";
			this.uNRemoveProductFromFavorites.Click += new System.EventHandler(this.FavorisierteFirma_Click);
			// 
			// tslSeparator
			// 
			this.tslSeparator.Name = "tslSeparator";
			resources.ApplyResources(this.tslSeparator, "tslSeparator");
			// 
			// lbSearch
			// 
			this.lbSearch.Margin = new System.Windows.Forms.Padding(10, 1, 0, 2);
			this.lbSearch.Name = "lbSearch";
			resources.ApplyResources(this.lbSearch, "lbSearch");
			// 
			// txtSearch
			// 
			this.txtSearch.Name = "txtSearch";
			resources.ApplyResources(this.txtSearch, "txtSearch");
			this.txtSearch.Leave += new System.EventHandler(this.txtSearch_TextClear);
			this.txtSearch.TextChanged += new System.EventHandler(this.txtSearch_TextChanged);
			// 
			// lbSolSelect
			// 
			this.lbSolSelect.Name = "lbSolSelect";
			resources.ApplyResources(this.lbSolSelect, "lbSolSelect");
			// 
			// tableLayoutPanel2
			// 
			resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
			this.tableLayoutPanel2.Controls.Add(this.pnlButtons, 0, 1);
			this.tableLayoutPanel2.Controls.Add(this.splitContainer, 0, 0);
			this.tableLayoutPanel2.Name = "tableLayoutPanel2";
			// 
			// pnlButtons
			// 
			this.pnlButtons.Controls.Add(this.btnHelp);
			this.pnlButtons.Controls.Add(this.btnCancel);
			this.pnlButtons.Controls.Add(this.btnOK);
			this.pnlButtons.Controls.Add(this.btnRemove);
			this.pnlButtons.Controls.Add(this.btnAdd);
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnHelp
			// 
			resources.ApplyResources(this.btnHelp, "btnHelp");
			this.btnHelp.Image = global::QuareTix.PV.Main.Images.help;
			this.btnHelp.Name = "btnHelp";
			this.btnHelp.UseVisualStyleBackColor = true;
			this.btnHelp.Click += new System.EventHandler(this.ShowHelp);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnRemove
			// 
			resources.ApplyResources(this.btnRemove, "btnRemove");
			this.btnRemove.Image = global::QuareTix.PV.Main.Images.auswahl_loeschen;
			this.btnRemove.Name = "btnRemove";
			this.btnRemove.UseVisualStyleBackColor = true;
			this.btnRemove.Click += new System.EventHandler(this.RemoveCompanyFromCategory_Click);
			// 
			// btnAdd
			// 
			resources.ApplyResources(this.btnAdd, "btnAdd");
			this.btnAdd.Image = global::QuareTix.PV.Main.Images.auswahl_hinzufuegen;
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.UseVisualStyleBackColor = true;
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// FormProduct
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Controls.Add(this.tableLayoutPanel2);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "FormProduct";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormProduct_HelpRequested);
			this.splitContainer.Panel1.ResumeLayout(false);
			this.splitContainer.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
			this.splitContainer.ResumeLayout(false);
			this.tableLayoutPanel7.ResumeLayout(false);
			this.tableLayoutPanel7.PerformLayout();
			this.tsTreeNodeTools.ResumeLayout(false);
			this.tsTreeNodeTools.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.UltraTreeBetreiber)).EndInit();
			this.icmTreeNodeTools.ResumeLayout(false);
			this.tableLayoutPanel6.ResumeLayout(false);
			this.tableLayoutPanel6.PerformLayout();
			this.tableLayoutPanel15.ResumeLayout(false);
			this.tableLayoutPanel15.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.GridGridBetreiber)).EndInit();
			this.icmGridGridBetreiber.ResumeLayout(false);
			this.tsTableTools.ResumeLayout(false);
			this.tsTableTools.PerformLayout();
			this.tableLayoutPanel2.ResumeLayout(false);
			this.pnlButtons.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.SplitContainer splitContainer;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel7;
		private System.Windows.Forms.ToolStrip tsTreeNodeTools;
		private System.Windows.Forms.ToolStripButton btnMoveToFavorites;
		private System.Windows.Forms.ToolStripButton btnRemoveFromfavorites;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel6;
		private System.Windows.Forms.ToolStrip tsTableTools;
		private System.Windows.Forms.ToolStripButton btnNewCategory;
		private System.Windows.Forms.ToolStripButton btnEditProduct;
		private System.Windows.Forms.ToolStripButton btnDeleteCategory;
		private System.Windows.Forms.ToolStripSeparator tslTableToolsSeparator1;
		private System.Windows.Forms.ToolStripButton btnColumnChooser;
		private System.Windows.Forms.ToolStripSeparator tslTableToolsSeparator2;
		private System.Windows.Forms.ToolStripButton uNAddProductToFavorites;
		private System.Windows.Forms.ToolStripButton uNRemoveProductFromFavorites;
		private Infragistics.Win.UltraWinGrid.UltraGrid GridGridBetreiber;
		private Infragistics.Win.UltraWinTree.UltraTree UltraTreeBetreiber;
		private System.Windows.Forms.ToolStripButton btnCopyProduct;
		private System.Windows.Forms.ContextMenuStrip icmGridGridBetreiber;
		private System.Windows.Forms.ToolStripMenuItem icmNewProduct;
		private System.Windows.Forms.ToolStripMenuItem icmCopyProduct;
		private System.Windows.Forms.ToolStripMenuItem icmEditProduct;
		private System.Windows.Forms.ToolStripMenuItem icmDeleteCategory;
		private System.Windows.Forms.ToolStripMenuItem icmMoveToFavorites;
		private System.Windows.Forms.ToolStripMenuItem icmRemoveProductFromFavorites;
		private System.Windows.Forms.ContextMenuStrip icmTreeNodeTools;
		private System.Windows.Forms.ToolStripMenuItem icmAddCompanyToFavorites;
		private System.Windows.Forms.ToolStripMenuItem icmRemoveCompanyFromFavorites;
		private System.Windows.Forms.ToolStripSeparator tslSeparator;
		private System.Windows.Forms.ToolStripLabel lbSearch;
		private System.Windows.Forms.ToolStripTextBox txtSearch;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel15;
		private System.Windows.Forms.CheckBox chbWithNotAvailable;
		private System.Windows.Forms.CheckBox chbOnlyUser;
		private System.Windows.Forms.ToolStripLabel lbSolSelect;
		private System.Windows.Forms.Button btnHelp;
		private System.Windows.Forms.Button btnRemove;
		private System.Windows.Forms.Button btnAdd;
		private System.Windows.Forms.CheckBox chbCrcSelection;
		private System.Windows.Forms.Label lbSpacer;
	}
}
