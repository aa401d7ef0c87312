namespace QuareTix.PV.Main.GUI
{
    partial class uc3DVisualization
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

        #region Vom Komponenten-Designer generierter Code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(uc3DVisualization));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet1 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn1 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet2 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn2 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet3 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode1 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.Override _override1 = new Infragistics.Win.UltraWinTree.Override();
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
            this.FLInfo = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.ultraGroupBoxMain = new Infragistics.Win.Misc.UltraGroupBox();
            this._tree3DLeftSplitContainer = new System.Windows.Forms.SplitContainer();
            this.tree = new Infragistics.Win.UltraWinTree.UltraTree();
            this.ptbVisualisierung = new System.Windows.Forms.Panel();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.lbAnzversch = new Infragistics.Win.Misc.UltraLabel();
            this.lbAnzWR = new Infragistics.Win.Misc.UltraLabel();
            this.lbGenLeistg = new Infragistics.Win.Misc.UltraLabel();
            this.lbAnzMod = new Infragistics.Win.Misc.UltraLabel();
            this.lbAnzMod2 = new Infragistics.Win.Misc.UltraLabel();
            this.tbFLGen = new Infragistics.Win.Misc.UltraLabel();
            this.lblAnzWR = new Infragistics.Win.Misc.UltraLabel();
            this.lblGenLeistg = new Infragistics.Win.Misc.UltraLabel();
            this.lblAnzMod = new Infragistics.Win.Misc.UltraLabel();
            this.lblAnzFL = new Infragistics.Win.Misc.UltraLabel();
            this._leftPanelButtonsBottom = new System.Windows.Forms.Panel();
            this.btnConvertInTree = new Infragistics.Win.Misc.UltraButton();
            this.lblProject = new Infragistics.Win.Misc.UltraLabel();
            this.picProject = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.panelPowerGrid = new Infragistics.Win.Misc.UltraPanel();
            this.picVseller = new System.Windows.Forms.PictureBox();
            this.lblVseller = new System.Windows.Forms.Label();
            this.ptb3DView = new System.Windows.Forms.Panel();
            this.panel3DView = new System.Windows.Forms.Panel();
            this.tableLayoutPanel3DView = new System.Windows.Forms.TableLayoutPanel();
            this.lblModul = new System.Windows.Forms.Label();
            this.panelModul = new System.Windows.Forms.Panel();
            this.PicModulfeld = new System.Windows.Forms.PictureBox();
            this.tbModulLeistung = new System.Windows.Forms.Label();
            this.tbFLName = new Infragistics.Win.Misc.UltraLabel();
            this.labelModulflAnz = new System.Windows.Forms.Label();
            this.panelAnzahl = new System.Windows.Forms.Panel();
            this.tbAnzMod1FL = new System.Windows.Forms.Label();
            this.tbGenerator = new System.Windows.Forms.Label();
            this.labelOrientation = new System.Windows.Forms.Label();
            this.panelAusrichtung = new System.Windows.Forms.Panel();
            this.tbAusrichtung = new System.Windows.Forms.Label();
            this.tbAzimut = new System.Windows.Forms.Label();
            this.labelCaptorTilt = new System.Windows.Forms.Label();
            this.panelNeigung = new System.Windows.Forms.Panel();
            this.tbNeigung = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.panelEinbausituation = new System.Windows.Forms.Panel();
            this.tbInstallSituation = new System.Windows.Forms.Label();
            this.panelCompassFrame = new System.Windows.Forms.Panel();
            this.panelCompass = new System.Windows.Forms.Panel();
            this.lbVerlustefaktoren = new System.Windows.Forms.LinkLabel();
            this.panelDegradationImage = new System.Windows.Forms.Panel();
            this.picDegradation = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.rightPanelDegradation = new System.Windows.Forms.Panel();
            this.tableLayoutPanelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxMain)).BeginInit();
            this.ultraGroupBoxMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._tree3DLeftSplitContainer)).BeginInit();
            this._tree3DLeftSplitContainer.Panel1.SuspendLayout();
            this._tree3DLeftSplitContainer.Panel2.SuspendLayout();
            this._tree3DLeftSplitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tree)).BeginInit();
            this.ptbVisualisierung.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.panelPowerGrid.ClientArea.SuspendLayout();
            this.panelPowerGrid.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picVseller)).BeginInit();
            this.ptb3DView.SuspendLayout();
            this.panel3DView.SuspendLayout();
            this.tableLayoutPanel3DView.SuspendLayout();
            this.panelModul.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PicModulfeld)).BeginInit();
            this.panelAnzahl.SuspendLayout();
            this.panelAusrichtung.SuspendLayout();
            this.panelNeigung.SuspendLayout();
            this.panelEinbausituation.SuspendLayout();
            this.panelCompassFrame.SuspendLayout();
            this.panelDegradationImage.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent;
            this.tableLayoutPanelMain.Controls.Add(this.ultraGroupBoxMain, 1, 2);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // ultraGroupBoxMain
            // 
            this.ultraGroupBoxMain.BorderStyle = (Infragistics.Win.Misc.GroupBoxBorderStyle)13;
            this.ultraGroupBoxMain.Controls.Add(this._tree3DLeftSplitContainer);
            resources.ApplyResources(this.ultraGroupBoxMain, "ultraGroupBoxMain");
            this.ultraGroupBoxMain.Name = "ultraGroupBoxMain";
            // 
            // _tree3DLeftSplitContainer
            // 
            resources.ApplyResources(this._tree3DLeftSplitContainer, "_tree3DLeftSplitContainer");
            this._tree3DLeftSplitContainer.BackColor = System.Drawing.SystemColors.Control;
            this._tree3DLeftSplitContainer.Name = "_tree3DLeftSplitContainer";
            // 
            // _tree3DLeftSplitContainer.Panel1
            // 
            this._tree3DLeftSplitContainer.Panel1.Controls.Add(this.tree);
            // 
            // _tree3DLeftSplitContainer.Panel2
            // 
            this._tree3DLeftSplitContainer.Panel2.Controls.Add(this.ptbVisualisierung);
            this._tree3DLeftSplitContainer.Panel2.Controls.Add(this.ptb3DView);
            this._tree3DLeftSplitContainer.Panel2.Controls.Add(this.rightPanelDegradation);
            // 
            // tree
            // 
            resources.ApplyResources(this.tree, "tree");
            appearance1.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData";
            this.tree.Appearance = appearance1;
            this.tree.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.tree.ColumnSettings.AllowColMoving = (Infragistics.Win.Layout.GridBagLayoutAllowMoving)1;
            this.tree.ColumnSettings.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            this.tree.ColumnSettings.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded4;
            this.tree.ColumnSettings.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            appearance2.BackColor = System.Drawing.Color.White;
            appearance2.BackColor2 = System.Drawing.Color.White;
            appearance2.BorderColor = System.Drawing.Color.White;
            appearance2.BorderColor2 = System.Drawing.Color.White;
            appearance2.BorderColor3DBase = System.Drawing.Color.White;
            appearance2.ForeColor = System.Drawing.Color.White;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData";
            this.tree.ColumnSettings.ColumnHeaderAppearance = appearance2;
            appearance3.BorderColor = System.Drawing.Color.Transparent;
            appearance3.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData";
            ultraTreeColumnSet1.CellAppearance = appearance3;
            appearance4.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData";
            ultraTreeNodeColumn1.ActiveCellAppearance = appearance4;
            ultraTreeNodeColumn1.Key = "Name";
            ultraTreeNodeColumn1.LayoutInfo.PreferredCellSize = new System.Drawing.Size(150, 24);
            ultraTreeNodeColumn1.LayoutInfo.PreferredLabelSize = new System.Drawing.Size(150, 26);
            ultraTreeNodeColumn1.LayoutInfo.SpanX = 2;
            ultraTreeNodeColumn1.LayoutInfo.SpanY = 2;
            ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn1);
            ultraTreeColumnSet1.Key = "Modulfelder";
            appearance5.BorderColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData";
            ultraTreeColumnSet2.CellAppearance = appearance5;
            ultraTreeNodeColumn2.Key = "Name";
            ultraTreeColumnSet2.Columns.Add(ultraTreeNodeColumn2);
            ultraTreeColumnSet2.Key = "Simulationsparameter";
            this.tree.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet1);
            this.tree.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet2);
            this.tree.ColumnSettings.HeaderStyle = (Infragistics.Win.HeaderStyle)4;
            this.tree.ColumnSettings.LabelPosition = (Infragistics.Win.UltraWinTree.NodeLayoutLabelPosition)1;
            ultraTreeColumnSet3.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeColumnSet3.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeColumnSet3.HeaderStyle = (Infragistics.Win.HeaderStyle)4;
            ultraTreeColumnSet3.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            this.tree.ColumnSettings.RootColumnSet = ultraTreeColumnSet3;
            this.tree.ColumnSettings.ShowBandNodes = (Infragistics.Win.UltraWinTree.ShowBandNodes)1;
            this.tree.ColumnSettings.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            this.tree.FullRowSelect = true;
            this.tree.HideExpansionIndicators = (Infragistics.Win.UltraWinTree.HideExpansionIndicators)1;
            this.tree.HideSelection = false;
            this.tree.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.tree.Name = "tree";
            this.tree.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.tree.NodeConnectorStyle = (Infragistics.Win.UltraWinTree.NodeConnectorStyle)2;
            ultraTreeNode1.AllowCellEdit = (Infragistics.Win.UltraWinTree.AllowCellEdit)1;
            resources.ApplyResources(ultraTreeNode1, "ultraTreeNode1");
            ultraTreeNode1.ForceApplyResources = "";
            this.tree.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode1});
            appearance6.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData";
            _override1.ActiveNodeAppearance = appearance6;
            appearance7.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData";
            _override1.SelectedNodeAppearance = appearance7;
            this.tree.Override = _override1;
            this.tree.Scrollable = (Infragistics.Win.UltraWinTree.Scrollbar)3;
            this.tree.ViewStyle = (Infragistics.Win.UltraWinTree.ViewStyle)4;
            this.tree.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.tree_AfterSelect);
            // 
            // ptbVisualisierung
            // 
            this.ptbVisualisierung.Controls.Add(this.tableLayoutPanel3);
            resources.ApplyResources(this.ptbVisualisierung, "ptbVisualisierung");
            this.ptbVisualisierung.Name = "ptbVisualisierung";
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.lbAnzversch, 2, 9);
            this.tableLayoutPanel3.Controls.Add(this.lbAnzWR, 2, 7);
            this.tableLayoutPanel3.Controls.Add(this.lbGenLeistg, 2, 8);
            this.tableLayoutPanel3.Controls.Add(this.lbAnzMod, 2, 6);
            this.tableLayoutPanel3.Controls.Add(this.lbAnzMod2, 2, 5);
            this.tableLayoutPanel3.Controls.Add(this.tbFLGen, 1, 9);
            this.tableLayoutPanel3.Controls.Add(this.lblAnzWR, 1, 7);
            this.tableLayoutPanel3.Controls.Add(this.lblGenLeistg, 1, 8);
            this.tableLayoutPanel3.Controls.Add(this.lblAnzMod, 1, 6);
            this.tableLayoutPanel3.Controls.Add(this.lblAnzFL, 1, 5);
            this.tableLayoutPanel3.Controls.Add(this._leftPanelButtonsBottom, 1, 2);
            this.tableLayoutPanel3.Controls.Add(this.btnConvertInTree, 2, 1);
            this.tableLayoutPanel3.Controls.Add(this.lblProject, 1, 1);
            this.tableLayoutPanel3.Controls.Add(this.picProject, 1, 4);
            this.tableLayoutPanel3.Controls.Add(this.panelPowerGrid, 1, 10);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // lbAnzversch
            // 
            appearance8.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(appearance8, "appearance8");
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            appearance8.ForceApplyResources = "FontData";
            this.lbAnzversch.Appearance = appearance8;
            resources.ApplyResources(this.lbAnzversch, "lbAnzversch");
            this.lbAnzversch.Name = "lbAnzversch";
            // 
            // lbAnzWR
            // 
            appearance9.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(appearance9, "appearance9");
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            appearance9.ForceApplyResources = "FontData";
            this.lbAnzWR.Appearance = appearance9;
            resources.ApplyResources(this.lbAnzWR, "lbAnzWR");
            this.lbAnzWR.Name = "lbAnzWR";
            // 
            // lbGenLeistg
            // 
            appearance10.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(appearance10, "appearance10");
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            appearance10.ForceApplyResources = "FontData";
            this.lbGenLeistg.Appearance = appearance10;
            resources.ApplyResources(this.lbGenLeistg, "lbGenLeistg");
            this.lbGenLeistg.Name = "lbGenLeistg";
            // 
            // lbAnzMod
            // 
            appearance11.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(appearance11, "appearance11");
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            appearance11.ForceApplyResources = "FontData";
            this.lbAnzMod.Appearance = appearance11;
            resources.ApplyResources(this.lbAnzMod, "lbAnzMod");
            this.lbAnzMod.Name = "lbAnzMod";
            // 
            // lbAnzMod2
            // 
            appearance12.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(appearance12, "appearance12");
            resources.ApplyResources(appearance12.FontData, "appearance12.FontData");
            appearance12.ForceApplyResources = "FontData";
            this.lbAnzMod2.Appearance = appearance12;
            resources.ApplyResources(this.lbAnzMod2, "lbAnzMod2");
            this.lbAnzMod2.Name = "lbAnzMod2";
            // 
            // tbFLGen
            // 
            resources.ApplyResources(appearance13, "appearance13");
            resources.ApplyResources(appearance13.FontData, "appearance13.FontData");
            appearance13.ForceApplyResources = "FontData";
            this.tbFLGen.Appearance = appearance13;
            resources.ApplyResources(this.tbFLGen, "tbFLGen");
            this.tbFLGen.Name = "tbFLGen";
            // 
            // lblAnzWR
            // 
            resources.ApplyResources(appearance14, "appearance14");
            resources.ApplyResources(appearance14.FontData, "appearance14.FontData");
            appearance14.ForceApplyResources = "FontData";
            this.lblAnzWR.Appearance = appearance14;
            resources.ApplyResources(this.lblAnzWR, "lblAnzWR");
            this.lblAnzWR.Name = "lblAnzWR";
            // 
            // lblGenLeistg
            // 
            resources.ApplyResources(appearance15, "appearance15");
            resources.ApplyResources(appearance15.FontData, "appearance15.FontData");
            appearance15.ForceApplyResources = "FontData";
            this.lblGenLeistg.Appearance = appearance15;
            resources.ApplyResources(this.lblGenLeistg, "lblGenLeistg");
            this.lblGenLeistg.Name = "lblGenLeistg";
            // 
            // lblAnzMod
            // 
            resources.ApplyResources(appearance16, "appearance16");
            resources.ApplyResources(appearance16.FontData, "appearance16.FontData");
            appearance16.ForceApplyResources = "FontData";
            this.lblAnzMod.Appearance = appearance16;
            resources.ApplyResources(this.lblAnzMod, "lblAnzMod");
            this.lblAnzMod.Name = "lblAnzMod";
            // 
            // lblAnzFL
            // 
            resources.ApplyResources(appearance17, "appearance17");
            resources.ApplyResources(appearance17.FontData, "appearance17.FontData");
            appearance17.ForceApplyResources = "FontData";
            this.lblAnzFL.Appearance = appearance17;
            resources.ApplyResources(this.lblAnzFL, "lblAnzFL");
            this.lblAnzFL.Name = "lblAnzFL";
            // 
            // _leftPanelButtonsBottom
            // 
            this._leftPanelButtonsBottom.BackColor = System.Drawing.SystemColors.ActiveBorder;
            this.tableLayoutPanel3.SetColumnSpan(this._leftPanelButtonsBottom, 2);
            resources.ApplyResources(this._leftPanelButtonsBottom, "_leftPanelButtonsBottom");
            this._leftPanelButtonsBottom.Name = "_leftPanelButtonsBottom";
            // 
            // btnConvertInTree
            // 
            resources.ApplyResources(this.btnConvertInTree, "btnConvertInTree");
            appearance18.Image = Images.bearbeiten;
            resources.ApplyResources(appearance18.FontData, "appearance18.FontData");
            resources.ApplyResources(appearance18, "appearance18");
            appearance18.ForceApplyResources = "FontData";
            this.btnConvertInTree.Appearance = appearance18;
            this.btnConvertInTree.Name = "btnConvertInTree";
            this.btnConvertInTree.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // lblProject
            // 
            resources.ApplyResources(appearance19, "appearance19");
            resources.ApplyResources(appearance19.FontData, "appearance19.FontData");
            appearance19.ForceApplyResources = "FontData";
            this.lblProject.Appearance = appearance19;
            resources.ApplyResources(this.lblProject, "lblProject");
            this.lblProject.Name = "lblProject";
            // 
            // picProject
            // 
            appearance20.ImageHAlign = Infragistics.Win.HAlign.Left;
            resources.ApplyResources(appearance20.FontData, "appearance20.FontData");
            resources.ApplyResources(appearance20, "appearance20");
            appearance20.ForceApplyResources = "FontData";
            this.picProject.Appearance = appearance20;
            this.picProject.BorderShadowColor = System.Drawing.Color.Empty;
            this.tableLayoutPanel3.SetColumnSpan(this.picProject, 2);
            this.picProject.Cursor = System.Windows.Forms.Cursors.Hand;
            this.picProject.DefaultImage = ((System.Drawing.Image)(resources.GetObject("picProject.DefaultImage")));
            resources.ApplyResources(this.picProject, "picProject");
            this.picProject.Name = "picProject";
            this.picProject.ScaleImage = (Infragistics.Win.ScaleImage)1;
            this.picProject.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // panelPowerGrid
            // 
            // 
            // panelPowerGrid.ClientArea
            // 
            this.panelPowerGrid.ClientArea.Controls.Add(this.picVseller);
            this.panelPowerGrid.ClientArea.Controls.Add(this.lblVseller);
            resources.ApplyResources(this.panelPowerGrid, "panelPowerGrid");
            this.panelPowerGrid.Name = "panelPowerGrid";
            // 
            // picVseller
            // 
            this.picVseller.Cursor = System.Windows.Forms.Cursors.Hand;
            this.picVseller.Image = Images.meldungen_info;
            resources.ApplyResources(this.picVseller, "picVseller");
            this.picVseller.Name = "picVseller";
            this.picVseller.TabStop = false;
            this.picVseller.Click += new System.EventHandler(this.picVseller_Click);
            // 
            // lblVseller
            // 
            resources.ApplyResources(this.lblVseller, "lblVseller");
            this.lblVseller.Name = "lblVseller";
            this.lblVseller.UseCompatibleTextRendering = true;
            // 
            // ptb3DView
            // 
            this.ptb3DView.Controls.Add(this.panel3DView);
            resources.ApplyResources(this.ptb3DView, "ptb3DView");
            this.ptb3DView.Name = "ptb3DView";
            // 
            // panel3DView
            // 
            this.panel3DView.Controls.Add(this.tableLayoutPanel3DView);
            resources.ApplyResources(this.panel3DView, "panel3DView");
            this.panel3DView.Name = "panel3DView";
            // 
            // tableLayoutPanel3DView
            // 
            resources.ApplyResources(this.tableLayoutPanel3DView, "tableLayoutPanel3DView");
            this.tableLayoutPanel3DView.Controls.Add(this.lblModul, 1, 1);
            this.tableLayoutPanel3DView.Controls.Add(this.panelModul, 2, 1);
            this.tableLayoutPanel3DView.Controls.Add(this.labelModulflAnz, 1, 2);
            this.tableLayoutPanel3DView.Controls.Add(this.panelAnzahl, 2, 2);
            this.tableLayoutPanel3DView.Controls.Add(this.labelOrientation, 1, 3);
            this.tableLayoutPanel3DView.Controls.Add(this.panelAusrichtung, 2, 3);
            this.tableLayoutPanel3DView.Controls.Add(this.labelCaptorTilt, 1, 4);
            this.tableLayoutPanel3DView.Controls.Add(this.panelNeigung, 2, 4);
            this.tableLayoutPanel3DView.Controls.Add(this.label10, 1, 5);
            this.tableLayoutPanel3DView.Controls.Add(this.panelEinbausituation, 2, 5);
            this.tableLayoutPanel3DView.Controls.Add(this.panelCompassFrame, 4, 3);
            this.tableLayoutPanel3DView.Controls.Add(this.lbVerlustefaktoren, 4, 5);
            this.tableLayoutPanel3DView.Controls.Add(this.panelDegradationImage, 2, 7);
            this.tableLayoutPanel3DView.Name = "tableLayoutPanel3DView";
            // 
            // lblModul
            // 
            resources.ApplyResources(this.lblModul, "lblModul");
            this.lblModul.Name = "lblModul";
            // 
            // panelModul
            // 
            this.panelModul.BackColor = System.Drawing.Color.White;
            this.tableLayoutPanel3DView.SetColumnSpan(this.panelModul, 4);
            this.panelModul.Controls.Add(this.PicModulfeld);
            this.panelModul.Controls.Add(this.tbModulLeistung);
            this.panelModul.Controls.Add(this.tbFLName);
            resources.ApplyResources(this.panelModul, "panelModul");
            this.panelModul.Name = "panelModul";
            // 
            // PicModulfeld
            // 
            this.PicModulfeld.Cursor = System.Windows.Forms.Cursors.Hand;
            this.PicModulfeld.Image = Images.meldungen_info;
            resources.ApplyResources(this.PicModulfeld, "PicModulfeld");
            this.PicModulfeld.Name = "PicModulfeld";
            this.PicModulfeld.TabStop = false;
            // 
            // tbModulLeistung
            // 
            resources.ApplyResources(this.tbModulLeistung, "tbModulLeistung");
            this.tbModulLeistung.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tbModulLeistung.Name = "tbModulLeistung";
            // 
            // tbFLName
            // 
            appearance21.FontData.Name = resources.GetString("appearance21.FontData.Name");
            appearance21.FontData.SizeInPoints = ((float)(resources.GetObject("appearance21.FontData.SizeInPoints")));
            appearance21.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance21.TextTrimming = (Infragistics.Win.TextTrimming)3;
            resources.ApplyResources(appearance21, "appearance21");
            appearance21.ForceApplyResources = "";
            this.tbFLName.Appearance = appearance21;
            resources.ApplyResources(this.tbFLName, "tbFLName");
            this.tbFLName.Name = "tbFLName";
            this.tbFLName.WrapText = false;
            // 
            // labelModulflAnz
            // 
            resources.ApplyResources(this.labelModulflAnz, "labelModulflAnz");
            this.labelModulflAnz.Name = "labelModulflAnz";
            // 
            // panelAnzahl
            // 
            this.panelAnzahl.Controls.Add(this.tbAnzMod1FL);
            this.panelAnzahl.Controls.Add(this.tbGenerator);
            resources.ApplyResources(this.panelAnzahl, "panelAnzahl");
            this.panelAnzahl.Name = "panelAnzahl";
            // 
            // tbAnzMod1FL
            // 
            resources.ApplyResources(this.tbAnzMod1FL, "tbAnzMod1FL");
            this.tbAnzMod1FL.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tbAnzMod1FL.Name = "tbAnzMod1FL";
            // 
            // tbGenerator
            // 
            resources.ApplyResources(this.tbGenerator, "tbGenerator");
            this.tbGenerator.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tbGenerator.Name = "tbGenerator";
            // 
            // labelOrientation
            // 
            resources.ApplyResources(this.labelOrientation, "labelOrientation");
            this.labelOrientation.Name = "labelOrientation";
            // 
            // panelAusrichtung
            // 
            this.panelAusrichtung.Controls.Add(this.tbAusrichtung);
            this.panelAusrichtung.Controls.Add(this.tbAzimut);
            resources.ApplyResources(this.panelAusrichtung, "panelAusrichtung");
            this.panelAusrichtung.Name = "panelAusrichtung";
            // 
            // tbAusrichtung
            // 
            resources.ApplyResources(this.tbAusrichtung, "tbAusrichtung");
            this.tbAusrichtung.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tbAusrichtung.Name = "tbAusrichtung";
            // 
            // tbAzimut
            // 
            resources.ApplyResources(this.tbAzimut, "tbAzimut");
            this.tbAzimut.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tbAzimut.Name = "tbAzimut";
            // 
            // labelCaptorTilt
            // 
            resources.ApplyResources(this.labelCaptorTilt, "labelCaptorTilt");
            this.labelCaptorTilt.Name = "labelCaptorTilt";
            // 
            // panelNeigung
            // 
            this.panelNeigung.Controls.Add(this.tbNeigung);
            resources.ApplyResources(this.panelNeigung, "panelNeigung");
            this.panelNeigung.Name = "panelNeigung";
            // 
            // tbNeigung
            // 
            resources.ApplyResources(this.tbNeigung, "tbNeigung");
            this.tbNeigung.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tbNeigung.Name = "tbNeigung";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // panelEinbausituation
            // 
            this.panelEinbausituation.Controls.Add(this.tbInstallSituation);
            resources.ApplyResources(this.panelEinbausituation, "panelEinbausituation");
            this.panelEinbausituation.Name = "panelEinbausituation";
            // 
            // tbInstallSituation
            // 
            resources.ApplyResources(this.tbInstallSituation, "tbInstallSituation");
            this.tbInstallSituation.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tbInstallSituation.Name = "tbInstallSituation";
            // 
            // panelCompassFrame
            // 
            this.tableLayoutPanel3DView.SetColumnSpan(this.panelCompassFrame, 2);
            this.panelCompassFrame.Controls.Add(this.panelCompass);
            resources.ApplyResources(this.panelCompassFrame, "panelCompassFrame");
            this.panelCompassFrame.Name = "panelCompassFrame";
            this.tableLayoutPanel3DView.SetRowSpan(this.panelCompassFrame, 2);
            // 
            // panelCompass
            // 
            resources.ApplyResources(this.panelCompass, "panelCompass");
            this.panelCompass.Name = "panelCompass";
            this.panelCompass.Paint += new System.Windows.Forms.PaintEventHandler(this.ptb3DView_Paint);
            // 
            // lbVerlustefaktoren
            // 
            resources.ApplyResources(this.lbVerlustefaktoren, "lbVerlustefaktoren");
            this.tableLayoutPanel3DView.SetColumnSpan(this.lbVerlustefaktoren, 2);
            this.lbVerlustefaktoren.Name = "lbVerlustefaktoren";
            this.lbVerlustefaktoren.TabStop = true;
            this.lbVerlustefaktoren.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lbVerlustefaktoren_Click);
            // 
            // panelDegradationImage
            // 
            this.tableLayoutPanel3DView.SetColumnSpan(this.panelDegradationImage, 4);
            this.panelDegradationImage.Controls.Add(this.picDegradation);
            resources.ApplyResources(this.panelDegradationImage, "panelDegradationImage");
            this.panelDegradationImage.Name = "panelDegradationImage";
            // 
            // picDegradation
            // 
            this.picDegradation.BorderShadowColor = System.Drawing.Color.Empty;
            resources.ApplyResources(this.picDegradation, "picDegradation");
            this.picDegradation.Name = "picDegradation";
            // 
            // rightPanelDegradation
            // 
            resources.ApplyResources(this.rightPanelDegradation, "rightPanelDegradation");
            this.rightPanelDegradation.Name = "rightPanelDegradation";
            // 
            // uc3DVisualization
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.DoubleBuffered = true;
            this.Name = "uc3DVisualization";
            this.tableLayoutPanelMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxMain)).EndInit();
            this.ultraGroupBoxMain.ResumeLayout(false);
            this._tree3DLeftSplitContainer.Panel1.ResumeLayout(false);
            this._tree3DLeftSplitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._tree3DLeftSplitContainer)).EndInit();
            this._tree3DLeftSplitContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.tree)).EndInit();
            this.ptbVisualisierung.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.panelPowerGrid.ClientArea.ResumeLayout(false);
            this.panelPowerGrid.ClientArea.PerformLayout();
            this.panelPowerGrid.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picVseller)).EndInit();
            this.ptb3DView.ResumeLayout(false);
            this.panel3DView.ResumeLayout(false);
            this.tableLayoutPanel3DView.ResumeLayout(false);
            this.tableLayoutPanel3DView.PerformLayout();
            this.panelModul.ResumeLayout(false);
            this.panelModul.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PicModulfeld)).EndInit();
            this.panelAnzahl.ResumeLayout(false);
            this.panelAnzahl.PerformLayout();
            this.panelAusrichtung.ResumeLayout(false);
            this.panelAusrichtung.PerformLayout();
            this.panelNeigung.ResumeLayout(false);
            this.panelNeigung.PerformLayout();
            this.panelEinbausituation.ResumeLayout(false);
            this.panelEinbausituation.PerformLayout();
            this.panelCompassFrame.ResumeLayout(false);
            this.panelDegradationImage.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxMain;
        private System.Windows.Forms.SplitContainer _tree3DLeftSplitContainer;
        private Infragistics.Win.UltraWinTree.UltraTree tree;
        private Infragistics.Win.Misc.UltraButton btnConvertInTree;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private Infragistics.Win.Misc.UltraLabel lblProject;
        private System.Windows.Forms.Panel _leftPanelButtonsBottom;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox picProject;
        private Infragistics.Win.Misc.UltraLabel lblAnzFL;
        private Infragistics.Win.Misc.UltraLabel lblAnzMod;
        private Infragistics.Win.Misc.UltraLabel lblGenLeistg;
        private Infragistics.Win.Misc.UltraLabel lbGenLeistg;
        private Infragistics.Win.Misc.UltraLabel lbAnzMod;
        private Infragistics.Win.Misc.UltraLabel lbAnzMod2;
        private Infragistics.Win.Misc.UltraLabel tbFLGen;
        private Infragistics.Win.Misc.UltraLabel lblAnzWR;
        private Infragistics.Win.Misc.UltraLabel lbAnzversch;
        private Infragistics.Win.Misc.UltraLabel lbAnzWR;
        private Infragistics.Win.Misc.UltraPanel panelPowerGrid;
        private System.Windows.Forms.PictureBox picVseller;
        private System.Windows.Forms.Label lblVseller;
        private System.Windows.Forms.Panel ptbVisualisierung;
        private System.Windows.Forms.Panel ptb3DView;
        private System.Windows.Forms.Panel rightPanelDegradation;
        private System.Windows.Forms.Panel panel3DView;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3DView;
        private System.Windows.Forms.Label lblModul;
        private System.Windows.Forms.Panel panelModul;
        private System.Windows.Forms.PictureBox PicModulfeld;
        private System.Windows.Forms.Label tbModulLeistung;
        private Infragistics.Win.Misc.UltraLabel tbFLName;
        private System.Windows.Forms.Label labelModulflAnz;
        private System.Windows.Forms.Panel panelAnzahl;
        private System.Windows.Forms.Label tbAnzMod1FL;
        private System.Windows.Forms.Label tbGenerator;
        private System.Windows.Forms.Label labelOrientation;
        private System.Windows.Forms.Panel panelAusrichtung;
        private System.Windows.Forms.Label tbAusrichtung;
        private System.Windows.Forms.Label tbAzimut;
        private System.Windows.Forms.Label labelCaptorTilt;
        private System.Windows.Forms.Panel panelNeigung;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Panel panelEinbausituation;
        private System.Windows.Forms.Label tbInstallSituation;
        private System.Windows.Forms.Panel panelCompassFrame;
        private System.Windows.Forms.Panel panelCompass;
        private System.Windows.Forms.LinkLabel lbVerlustefaktoren;
        private System.Windows.Forms.ToolTip FLInfo;
        private System.Windows.Forms.Panel panelDegradationImage;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox picDegradation;
        private System.Windows.Forms.Label tbNeigung;
    }
}
