namespace QuareTix.PV.Main.GUI
{
    partial class ucClusters
    {
        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucClusters));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet1 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn1 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn2 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn3 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet2 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn4 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet3 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn5 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode1 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode2 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.Override _override1 = new Infragistics.Win.UltraWinTree.Override();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton3 = new System.Windows.Forms.ToolStripButton();
            this.toolStrip2 = new System.Windows.Forms.ToolStrip();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxUebersicht = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelUebersicht = new System.Windows.Forms.TableLayoutPanel();
            this.lblGesamtleistung = new System.Windows.Forms.Label();
            this.panelGesamtenergie = new System.Windows.Forms.Panel();
            this.picGesamtenergie = new System.Windows.Forms.PictureBox();
            this.lblGesamtleistungWert = new System.Windows.Forms.Label();
            this.lblAutonomie = new System.Windows.Forms.Label();
            this.lblAutonomieWert = new System.Windows.Forms.Label();
            this.panelGesamtleistung = new System.Windows.Forms.Panel();
            this.picGesamtleistung = new System.Windows.Forms.PictureBox();
            this.groupBoxClusters = new Infragistics.Win.Misc.UltraGroupBox();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.treeClusters = new Infragistics.Win.UltraWinTree.UltraTree();
            this.toolStripCluster = new System.Windows.Forms.ToolStrip();
            this.tsbAdd = new System.Windows.Forms.ToolStripButton();
            this.tsbDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStrip2.SuspendLayout();
            this.tableLayoutPanelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxUebersicht)).BeginInit();
            this.groupBoxUebersicht.SuspendLayout();
            this.tableLayoutPanelUebersicht.SuspendLayout();
            this.panelGesamtenergie.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picGesamtenergie)).BeginInit();
            this.panelGesamtleistung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picGesamtleistung)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxClusters)).BeginInit();
            this.groupBoxClusters.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeClusters)).BeginInit();
            this.toolStripCluster.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStrip1
            // 
            resources.ApplyResources(this.toolStrip1, HiddenStrings.HiddenStringTable.Get(276738));
            this.toolStrip1.BackColor = System.Drawing.Color.White;
            this.toolStrip1.CanOverflow = false;
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.toolStrip1.Name = HiddenStrings.HiddenStringTable.Get(276768);
            this.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // toolStripButton1
            // 
            this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton1, HiddenStrings.HiddenStringTable.Get(276798));
            this.toolStripButton1.Name = HiddenStrings.HiddenStringTable.Get(276834);
            // 
            // toolStripButton2
            // 
            this.toolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton2, HiddenStrings.HiddenStringTable.Get(276870));
            this.toolStripButton2.Name = HiddenStrings.HiddenStringTable.Get(276906);
            // 
            // toolStripButton3
            // 
            this.toolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton3.Image = Images.loeschen;
            resources.ApplyResources(this.toolStripButton3, HiddenStrings.HiddenStringTable.Get(276942));
            this.toolStripButton3.Name = HiddenStrings.HiddenStringTable.Get(276978);
            // 
            // toolStrip2
            // 
            resources.ApplyResources(this.toolStrip2, HiddenStrings.HiddenStringTable.Get(277014));
            this.toolStrip2.BackColor = System.Drawing.Color.White;
            this.toolStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButton1,
            this.toolStripButton2,
            this.toolStripButton3});
            this.toolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.toolStrip2.Name = HiddenStrings.HiddenStringTable.Get(277038);
            this.toolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, HiddenStrings.HiddenStringTable.Get(277062));
            this.tableLayoutPanelMain.Controls.Add(this.groupBoxUebersicht, 1, 3);
            this.tableLayoutPanelMain.Controls.Add(this.groupBoxClusters, 1, 2);
            this.tableLayoutPanelMain.Name = HiddenStrings.HiddenStringTable.Get(277100);
            // 
            // groupBoxUebersicht
            // 
            this.groupBoxUebersicht.Controls.Add(this.tableLayoutPanelUebersicht);
            resources.ApplyResources(this.groupBoxUebersicht, HiddenStrings.HiddenStringTable.Get(277138));
            this.groupBoxUebersicht.Name = HiddenStrings.HiddenStringTable.Get(277154);
            // 
            // tableLayoutPanelUebersicht
            // 
            resources.ApplyResources(this.tableLayoutPanelUebersicht, HiddenStrings.HiddenStringTable.Get(277170));
            this.tableLayoutPanelUebersicht.Controls.Add(this.lblGesamtleistung, 0, 0);
            this.tableLayoutPanelUebersicht.Controls.Add(this.panelGesamtenergie, 2, 1);
            this.tableLayoutPanelUebersicht.Controls.Add(this.lblGesamtleistungWert, 1, 0);
            this.tableLayoutPanelUebersicht.Controls.Add(this.lblAutonomie, 0, 1);
            this.tableLayoutPanelUebersicht.Controls.Add(this.lblAutonomieWert, 1, 1);
            this.tableLayoutPanelUebersicht.Controls.Add(this.panelGesamtleistung, 2, 0);
            this.tableLayoutPanelUebersicht.Name = HiddenStrings.HiddenStringTable.Get(277208);
            // 
            // lblGesamtleistung
            // 
            resources.ApplyResources(this.lblGesamtleistung, HiddenStrings.HiddenStringTable.Get(277246));
            this.lblGesamtleistung.Name = HiddenStrings.HiddenStringTable.Get(277288);
            // 
            // panelGesamtenergie
            // 
            this.panelGesamtenergie.Controls.Add(this.picGesamtenergie);
            resources.ApplyResources(this.panelGesamtenergie, HiddenStrings.HiddenStringTable.Get(277330));
            this.panelGesamtenergie.Name = HiddenStrings.HiddenStringTable.Get(277346);
            this.panelGesamtenergie.Resize += new System.EventHandler(this.ucClusters_Layout_1);
            // 
            // picGesamtenergie
            // 
            resources.ApplyResources(this.picGesamtenergie, HiddenStrings.HiddenStringTable.Get(277362));
            this.picGesamtenergie.Name = HiddenStrings.HiddenStringTable.Get(277428);
            this.picGesamtenergie.TabStop = false;
            // 
            // lblGesamtleistungWert
            // 
            resources.ApplyResources(this.lblGesamtleistungWert, HiddenStrings.HiddenStringTable.Get(277494));
            this.lblGesamtleistungWert.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblGesamtleistungWert.Name = HiddenStrings.HiddenStringTable.Get(277544);
            // 
            // lblAutonomie
            // 
            resources.ApplyResources(this.lblAutonomie, HiddenStrings.HiddenStringTable.Get(277594));
            this.lblAutonomie.Name = HiddenStrings.HiddenStringTable.Get(277634);
            // 
            // lblAutonomieWert
            // 
            resources.ApplyResources(this.lblAutonomieWert, HiddenStrings.HiddenStringTable.Get(277674));
            this.lblAutonomieWert.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblAutonomieWert.Name = HiddenStrings.HiddenStringTable.Get(277722);
            // 
            // panelGesamtleistung
            // 
            this.panelGesamtleistung.Controls.Add(this.picGesamtleistung);
            resources.ApplyResources(this.panelGesamtleistung, HiddenStrings.HiddenStringTable.Get(277770));
            this.panelGesamtleistung.Name = HiddenStrings.HiddenStringTable.Get(277786);
            this.panelGesamtleistung.Resize += new System.EventHandler(this.ucClusters_Layout);
            // 
            // picGesamtleistung
            // 
            resources.ApplyResources(this.picGesamtleistung, HiddenStrings.HiddenStringTable.Get(277802));
            this.picGesamtleistung.Name = HiddenStrings.HiddenStringTable.Get(277870);
            this.picGesamtleistung.TabStop = false;
            // 
            // groupBoxClusters
            // 
            this.groupBoxClusters.Controls.Add(this.splitContainer);
            resources.ApplyResources(this.groupBoxClusters, HiddenStrings.HiddenStringTable.Get(277938));
            this.groupBoxClusters.Name = HiddenStrings.HiddenStringTable.Get(277960);
            // 
            // splitContainer
            // 
            resources.ApplyResources(this.splitContainer, HiddenStrings.HiddenStringTable.Get(277982));
            this.splitContainer.Name = HiddenStrings.HiddenStringTable.Get(277996);
            // 
            // splitContainer.Panel1
            // 
            this.splitContainer.Panel1.Controls.Add(this.treeClusters);
            this.splitContainer.Panel1.Controls.Add(this.toolStripCluster);
            this.splitContainer.Panel1.SizeChanged += new System.EventHandler(this.tsbAusgleichen_Click);
            // 
            // treeClusters
            // 
            appearance1.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance1.FontData, HiddenStrings.HiddenStringTable.Get(278010));
            resources.ApplyResources(appearance1, HiddenStrings.HiddenStringTable.Get(278054));
            appearance1.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278080);
            this.treeClusters.Appearance = appearance1;
            this.treeClusters.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.treeClusters.ColumnSettings.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None;
            this.treeClusters.ColumnSettings.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            this.treeClusters.ColumnSettings.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded3;
            this.treeClusters.ColumnSettings.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            appearance2.BackColor = System.Drawing.Color.White;
            appearance2.BackColor2 = System.Drawing.Color.White;
            appearance2.BorderColor = System.Drawing.Color.White;
            appearance2.BorderColor2 = System.Drawing.Color.White;
            appearance2.BorderColor3DBase = System.Drawing.Color.White;
            appearance2.ForeColor = System.Drawing.Color.White;
            resources.ApplyResources(appearance2.FontData, HiddenStrings.HiddenStringTable.Get(278102));
            resources.ApplyResources(appearance2, HiddenStrings.HiddenStringTable.Get(278146));
            appearance2.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278172);
            this.treeClusters.ColumnSettings.ColumnHeaderAppearance = appearance2;
            ultraTreeColumnSet1.AllowCellSizing = Infragistics.Win.UltraWinTree.LayoutSizing.Horizontal;
            ultraTreeColumnSet1.ColumnAutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodesWithDescendants;
            appearance3.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance3.FontData, HiddenStrings.HiddenStringTable.Get(278194));
            resources.ApplyResources(appearance3, HiddenStrings.HiddenStringTable.Get(278238));
            appearance3.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278264);
            ultraTreeNodeColumn1.ActiveCellAppearance = appearance3;
            ultraTreeNodeColumn1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full;
            ultraTreeNodeColumn1.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            ultraTreeNodeColumn1.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.None;
            ultraTreeNodeColumn1.CanShowExpansionIndicator = Infragistics.Win.DefaultableBoolean.False;
            appearance4.BorderColor = System.Drawing.Color.DarkGray;
            appearance4.Cursor = System.Windows.Forms.Cursors.IBeam;
            resources.ApplyResources(appearance4.FontData, HiddenStrings.HiddenStringTable.Get(278286));
            resources.ApplyResources(appearance4, HiddenStrings.HiddenStringTable.Get(278330));
            appearance4.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278356);
            ultraTreeNodeColumn1.CellAppearance = appearance4;
            ultraTreeNodeColumn1.Key = HiddenStrings.HiddenStringTable.Get(278378);
            ultraTreeNodeColumn1.LayoutInfo.PreferredCellSize = new System.Drawing.Size(30, 0);
            ultraTreeNodeColumn1.LayoutInfo.SpanX = 2;
            ultraTreeNodeColumn1.LayoutInfo.SpanY = 2;
            appearance5.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance5.FontData, HiddenStrings.HiddenStringTable.Get(278398));
            resources.ApplyResources(appearance5, HiddenStrings.HiddenStringTable.Get(278442));
            appearance5.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278468);
            ultraTreeNodeColumn2.ActiveCellAppearance = appearance5;
            ultraTreeNodeColumn2.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
            ultraTreeNodeColumn2.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            appearance6.BorderColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance6.FontData, HiddenStrings.HiddenStringTable.Get(278490));
            resources.ApplyResources(appearance6, HiddenStrings.HiddenStringTable.Get(278534));
            appearance6.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278560);
            ultraTreeNodeColumn2.CellAppearance = appearance6;
            ultraTreeNodeColumn2.Key = HiddenStrings.HiddenStringTable.Get(278582);
            ultraTreeNodeColumn2.LayoutInfo.PreferredCellSize = new System.Drawing.Size(20, 0);
            ultraTreeNodeColumn2.LayoutInfo.SpanX = 2;
            ultraTreeNodeColumn2.LayoutInfo.SpanY = 2;
            appearance7.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance7.FontData, HiddenStrings.HiddenStringTable.Get(278602));
            resources.ApplyResources(appearance7, HiddenStrings.HiddenStringTable.Get(278646));
            appearance7.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278672);
            ultraTreeNodeColumn3.ActiveCellAppearance = appearance7;
            ultraTreeNodeColumn3.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
            ultraTreeNodeColumn3.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            ultraTreeNodeColumn3.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodesWithDescendants;
            ultraTreeNodeColumn3.CanShowExpansionIndicator = Infragistics.Win.DefaultableBoolean.True;
            appearance8.BorderColor = System.Drawing.Color.Transparent;
            appearance8.Cursor = System.Windows.Forms.Cursors.Arrow;
            resources.ApplyResources(appearance8.FontData, HiddenStrings.HiddenStringTable.Get(278694));
            resources.ApplyResources(appearance8, HiddenStrings.HiddenStringTable.Get(278738));
            appearance8.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278764);
            ultraTreeNodeColumn3.CellAppearance = appearance8;
            ultraTreeNodeColumn3.Key = HiddenStrings.HiddenStringTable.Get(278786);
            ultraTreeNodeColumn3.LayoutInfo.AllowCellSizing = Infragistics.Win.UltraWinTree.LayoutSizing.Horizontal;
            ultraTreeNodeColumn3.LayoutInfo.AllowLabelSizing = Infragistics.Win.UltraWinTree.LayoutSizing.Horizontal;
            ultraTreeNodeColumn3.LayoutInfo.PreferredCellSize = new System.Drawing.Size(138, 22);
            ultraTreeNodeColumn3.LayoutInfo.PreferredLabelSize = new System.Drawing.Size(138, 26);
            ultraTreeNodeColumn3.LayoutInfo.SpanX = 2;
            ultraTreeNodeColumn3.LayoutInfo.SpanY = 2;
            ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn1);
            ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn2);
            ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn3);
            ultraTreeColumnSet1.Key = HiddenStrings.HiddenStringTable.Get(278806);
            ultraTreeColumnSet2.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full;
            ultraTreeColumnSet2.AllowCellSizing = Infragistics.Win.UltraWinTree.LayoutSizing.Horizontal;
            ultraTreeColumnSet2.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded1;
            ultraTreeColumnSet2.ColumnAutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodesWithDescendants;
            ultraTreeNodeColumn4.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full;
            ultraTreeNodeColumn4.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            ultraTreeNodeColumn4.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodesWithDescendants;
            ultraTreeNodeColumn4.CanShowExpansionIndicator = Infragistics.Win.DefaultableBoolean.True;
            appearance9.BorderColor = System.Drawing.Color.DarkGray;
            appearance9.Cursor = System.Windows.Forms.Cursors.IBeam;
            resources.ApplyResources(appearance9.FontData, HiddenStrings.HiddenStringTable.Get(278838));
            resources.ApplyResources(appearance9, HiddenStrings.HiddenStringTable.Get(278884));
            appearance9.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(278912);
            ultraTreeNodeColumn4.CellAppearance = appearance9;
            ultraTreeNodeColumn4.Key = HiddenStrings.HiddenStringTable.Get(278934);
            ultraTreeNodeColumn4.LayoutInfo.OriginX = 0;
            ultraTreeNodeColumn4.LayoutInfo.OriginY = 0;
            ultraTreeNodeColumn4.LayoutInfo.PreferredCellSize = new System.Drawing.Size(172, 22);
            ultraTreeNodeColumn4.LayoutInfo.PreferredLabelSize = new System.Drawing.Size(172, 26);
            ultraTreeNodeColumn4.LayoutInfo.SpanX = 3;
            ultraTreeNodeColumn4.LayoutInfo.SpanY = 2;
            ultraTreeColumnSet2.Columns.Add(ultraTreeNodeColumn4);
            ultraTreeColumnSet2.Key = HiddenStrings.HiddenStringTable.Get(278958);
            this.treeClusters.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet1);
            this.treeClusters.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet2);
            this.treeClusters.ColumnSettings.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            this.treeClusters.ColumnSettings.LabelPosition = Infragistics.Win.UltraWinTree.NodeLayoutLabelPosition.None;
            ultraTreeColumnSet3.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeColumnSet3.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeNodeColumn5.Key = HiddenStrings.HiddenStringTable.Get(278984);
            ultraTreeNodeColumn5.LayoutInfo.PreferredCellSize = new System.Drawing.Size(176, 22);
            ultraTreeNodeColumn5.LayoutInfo.PreferredLabelSize = new System.Drawing.Size(176, 26);
            ultraTreeNodeColumn5.LayoutInfo.SpanX = 2;
            ultraTreeNodeColumn5.LayoutInfo.SpanY = 2;
            ultraTreeColumnSet3.Columns.Add(ultraTreeNodeColumn5);
            ultraTreeColumnSet3.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            ultraTreeColumnSet3.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            this.treeClusters.ColumnSettings.RootColumnSet = ultraTreeColumnSet3;
            this.treeClusters.ColumnSettings.ShowBandNodes = Infragistics.Win.UltraWinTree.ShowBandNodes.Always;
            this.treeClusters.ColumnSettings.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            resources.ApplyResources(this.treeClusters, HiddenStrings.HiddenStringTable.Get(279016));
            this.treeClusters.FullRowSelect = true;
            this.treeClusters.HideExpansionIndicators = Infragistics.Win.UltraWinTree.HideExpansionIndicators.Always;
            this.treeClusters.HideSelection = false;
            this.treeClusters.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.treeClusters.Name = HiddenStrings.HiddenStringTable.Get(279054);
            this.treeClusters.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.treeClusters.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Dotted;
            ultraTreeNode1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
            ultraTreeNode1.LeftImages.Add(HiddenStrings.HiddenStringTable.Get(279092));
            ultraTreeNode2.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Full;
            resources.ApplyResources(ultraTreeNode2, HiddenStrings.HiddenStringTable.Get(279132));
            ultraTreeNode2.ForceApplyResources = "";
            ultraTreeNode1.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode2});
            resources.ApplyResources(ultraTreeNode1, HiddenStrings.HiddenStringTable.Get(279164));
            ultraTreeNode1.ForceApplyResources = "";
            this.treeClusters.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode1});
            appearance10.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance10.FontData, HiddenStrings.HiddenStringTable.Get(279196));
            resources.ApplyResources(appearance10, HiddenStrings.HiddenStringTable.Get(279242));
            appearance10.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(279270);
            _override1.ActiveNodeAppearance = appearance10;
            appearance11.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance11.FontData, HiddenStrings.HiddenStringTable.Get(279292));
            resources.ApplyResources(appearance11, HiddenStrings.HiddenStringTable.Get(279338));
            appearance11.ForceApplyResources = HiddenStrings.HiddenStringTable.Get(279366);
            _override1.SelectedNodeAppearance = appearance11;
            this.treeClusters.Override = _override1;
            this.treeClusters.SelectionBehavior = Infragistics.Win.UltraWinTree.SelectionBehavior.ExtendedAcrossCollections;
            this.treeClusters.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.FreeForm;
            this.treeClusters.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.treeClusters_AfterSelect);
            this.treeClusters.AfterCellExitEditMode += new Infragistics.Win.UltraWinTree.AfterCellExitEditModeEventHandler(this.treeClusters_AfterCellExitEditMode);
            this.treeClusters.CellValueChanged += new Infragistics.Win.UltraWinTree.CellValueChangedEventHandler(this.treeClusters_CellValueChanged);
            // 
            // toolStripCluster
            // 
            resources.ApplyResources(this.toolStripCluster, HiddenStrings.HiddenStringTable.Get(279388));
            this.toolStripCluster.BackColor = System.Drawing.Color.White;
            this.toolStripCluster.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAdd,
            this.tsbDelete});
            this.toolStripCluster.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.toolStripCluster.Name = HiddenStrings.HiddenStringTable.Get(279412);
            this.toolStripCluster.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            // 
            // tsbAdd
            // 
            this.tsbAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbAdd.Image = Images.kopieren;
            resources.ApplyResources(this.tsbAdd, HiddenStrings.HiddenStringTable.Get(279436));
            this.tsbAdd.Name = HiddenStrings.HiddenStringTable.Get(279452);
            this.tsbAdd.Click += new System.EventHandler(this.tsbAdd_Click);
            // 
            // tsbDelete
            // 
            this.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbDelete.Image = Images.loeschen;
            resources.ApplyResources(this.tsbDelete, HiddenStrings.HiddenStringTable.Get(279468));
            this.tsbDelete.Name = HiddenStrings.HiddenStringTable.Get(279492);
            this.tsbDelete.Click += new System.EventHandler(this.tsbDelete_Click);
            // 
            // ucClusters
            // 
            resources.ApplyResources(this, HiddenStrings.HiddenStringTable.Get(279516));
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange;
            this.BackColor = System.Drawing.SystemColors.HighlightText;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Name = HiddenStrings.HiddenStringTable.Get(279530);
            this.Tag = HiddenStrings.HiddenStringTable.Get(279554);
            this.Leave += new System.EventHandler(this.ucClusters_Leave);
            this.toolStrip2.ResumeLayout(false);
            this.toolStrip2.PerformLayout();
            this.tableLayoutPanelMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxUebersicht)).EndInit();
            this.groupBoxUebersicht.ResumeLayout(false);
            this.tableLayoutPanelUebersicht.ResumeLayout(false);
            this.tableLayoutPanelUebersicht.PerformLayout();
            this.panelGesamtenergie.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picGesamtenergie)).EndInit();
            this.panelGesamtleistung.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picGesamtleistung)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxClusters)).EndInit();
            this.groupBoxClusters.ResumeLayout(false);
            this.splitContainer.Panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
            this.splitContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.treeClusters)).EndInit();
            this.toolStripCluster.ResumeLayout(false);
            this.toolStripCluster.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private Infragistics.Win.Misc.UltraGroupBox groupBoxUebersicht;
        private System.Windows.Forms.Panel panelGesamtenergie;
        private Infragistics.Win.UltraWinTree.UltraTree treeClusters;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolStripButton1;
        private System.Windows.Forms.ToolStripButton toolStripButton2;
        private System.Windows.Forms.ToolStripButton toolStripButton3;
        private System.Windows.Forms.ToolStrip toolStrip2;
        private System.Windows.Forms.ToolStrip toolStripCluster;
        private System.Windows.Forms.ToolStripButton tsbAdd;
        private System.Windows.Forms.ToolStripButton tsbDelete;
        private Infragistics.Win.Misc.UltraGroupBox groupBoxClusters;
        private System.Windows.Forms.SplitContainer splitContainer;
        private System.Windows.Forms.Label lblGesamtleistungWert;
        private System.Windows.Forms.Label lblGesamtleistung;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelUebersicht;
        private System.Windows.Forms.Label lblAutonomieWert;
        private System.Windows.Forms.Label lblAutonomie;
        private System.Windows.Forms.Panel panelGesamtleistung;
        private System.Windows.Forms.PictureBox picGesamtenergie;
        private System.Windows.Forms.PictureBox picGesamtleistung;
    }
}
