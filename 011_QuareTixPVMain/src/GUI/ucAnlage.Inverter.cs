/*
 * Shows the inverter wirings (PvSystem objects) of the project's module areas as a tree on the
 * left, and an editor for the selected entry on the right. LoadPage stores the area list and
 * wiring list in fields. InitPage puts a fresh wiring table into panelTable and styles the page,
 * and UpdatePage rebuilds the tree through FillTree. Each tree node carries its areas in its first
 * cell's Tag and its PvSystem, or null, in its own Tag. GetSelectedAreas and GetSelectedSystem
 * read those back, so every handler works from the current tree selection. Edits either rebuild
 * the whole tree through UpdatePage or patch the selected node in place through
 * ChangedVerschaltung.
 */
namespace QuareTix.PV.Main.GUI
{
    using Contracts.Model;
    using DB;
    using QuareTix.PV.Contracts.Model;
    using QuareTix.PV.Main.GUI.UserControls;
    using QuareTix.PV.Main.Inverter;
    using QuareTix.PV.Main.PvField;
    using QuareTix.PV.Main.ProgramConfiguration;
    using ErrorHandling;
    using global::QuareTix.Common.Forms;
    using global::QuareTix.PV.Contracts;
    using global::QuareTix.PV.Main.Properties;
    using Infragistics.Win;
    using Infragistics.Win.FormattedLinkLabel;
    using Infragistics.Win.UltraWinTree;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// The wiring table created in InitPage gets this page as its InverterView, and the public
    /// members ChangedVerschaltung, AnlagenWrDeleteAllowed and UpdatePage are the ones that view
    /// exposes. The selectedRowIndex field is shared between FillTree, AddSystem_Click and
    /// treeSystems_AfterSelect to decide which node is selected after a rebuild.
    /// </summary>
    public class ucInverters : WorkflowManager.Page, IInverterView
    {
        /// <summary>
        /// Builds the layout; most texts, sizes and fonts come from the resource file through
        /// ApplyResources. The tree gets one column set keyed "Anlagen", which FillTree looks up by
        /// that key. The two nodes added here are removed by FillTree's Clear. In both toolStrip
        /// and contextMenu the add entry is added first (index 0) and the remove entry second
        /// (index 1); AddAllowed and AnlagenWrDeleteAllowed address them by those positions. The
        /// add and remove buttons and menu items share the same click handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager manager = new System.ComponentModel.ComponentResourceManager(typeof(ucInverters));
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            UltraTreeColumnSet set = new UltraTreeColumnSet();
            UltraTreeNodeColumn column = new UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            UltraTreeColumnSet set2 = new UltraTreeColumnSet();
            UltraTreeNode node = new UltraTreeNode();
            UltraTreeNode node2 = new UltraTreeNode();
            Override override2 = new Override();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.treeSystems = new Infragistics.Win.UltraWinTree.UltraTree();
            this.contextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuAddSystem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuRemoveSystem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStrip = new System.Windows.Forms.ToolStrip();
            this.btnAddSystem = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveSystem = new System.Windows.Forms.ToolStripButton();
            this.panelDetails = new System.Windows.Forms.Panel();
            this.detailsLayout = new System.Windows.Forms.TableLayoutPanel();
            this.groupInverterSelection = new Infragistics.Win.Misc.UltraGroupBox();
            this.linkInverterSelection = new Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel();
            this.btnTable = new System.Windows.Forms.Button();
            this.lblTable = new System.Windows.Forms.Label();
            this.lblAutomatic = new System.Windows.Forms.Label();
            this.btnAutomatic = new System.Windows.Forms.Button();
            this.panelTable = new System.Windows.Forms.Panel();
            this.groupOptions = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblFavorites = new System.Windows.Forms.Label();
            this.linkFavorites = new Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel();
            this.chkOnlyFavorites = new System.Windows.Forms.CheckBox();
            this.linkConstraints = new System.Windows.Forms.LinkLabel();
            this.linkCheckSystem = new System.Windows.Forms.LinkLabel();
            this.groupModuleAreas = new Infragistics.Win.Misc.UltraGroupBox();
            this.panelSeparator = new System.Windows.Forms.Panel();
            this.toolStripSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton3 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton4 = new System.Windows.Forms.ToolStripButton();
            this.mainLayout = new System.Windows.Forms.TableLayoutPanel();
            this.groupMain = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblMultipleAreasHint = new System.Windows.Forms.Label();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize) this.splitContainer).BeginInit();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize) this.treeSystems).BeginInit();
            this.contextMenu.SuspendLayout();
            this.toolStrip.SuspendLayout();
            this.panelDetails.SuspendLayout();
            this.detailsLayout.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize) this.groupInverterSelection).BeginInit();
            this.groupInverterSelection.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize) this.groupOptions).BeginInit();
            this.groupOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize) this.groupModuleAreas).BeginInit();
            this.mainLayout.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize) this.groupMain).BeginInit();
            this.groupMain.SuspendLayout();
            base.SuspendLayout();
            manager.ApplyResources(this.splitContainer, "splitContainer");
            this.splitContainer.BackColor = System.Drawing.SystemColors.Control;
            this.splitContainer.Name = "splitContainer";
            this.splitContainer.Panel1.BackColor = System.Drawing.Color.White;
            this.splitContainer.Panel1.Controls.Add(this.treeSystems);
            this.splitContainer.Panel1.Controls.Add(this.toolStrip);
            manager.ApplyResources(this.splitContainer.Panel2, "splitContainer.Panel2");
            this.splitContainer.Panel2.BackColor = System.Drawing.Color.White;
            this.splitContainer.Panel2.Controls.Add(this.panelDetails);
            appearance.ForeColor = System.Drawing.Color.Black;
            manager.ApplyResources(appearance.FontData, "appearance.FontData");
            manager.ApplyResources(appearance, "appearance");
            appearance.ForceApplyResources = "FontData";
            this.treeSystems.Appearance = appearance;
            this.treeSystems.AutoScrollHorizontal = Infragistics.Win.DefaultableBoolean.False;
            this.treeSystems.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.treeSystems.ColumnSettings.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None;
            this.treeSystems.ColumnSettings.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            this.treeSystems.ColumnSettings.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded4;
            this.treeSystems.ColumnSettings.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            appearance2.BackColor = Color.White;
            appearance2.BackColor2 = Color.White;
            appearance2.BorderColor = Color.White;
            appearance2.BorderColor2 = Color.White;
            appearance2.BorderColor3DBase = Color.White;
            appearance2.ForeColor = Color.White;
            manager.ApplyResources(appearance2.FontData, "appearance2.FontData");
            manager.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "ForeColor|FontData";
            this.treeSystems.ColumnSettings.ColumnHeaderAppearance = appearance2;
            set.ColumnAutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodesWithDescendants;
            appearance3.BackColor = Color.Transparent;
            manager.ApplyResources(appearance3.FontData, "appearance3.FontData");
            manager.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData";
            column.ActiveCellAppearance = appearance3;
            column.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
            appearance4.BorderColor = Color.Transparent;
            manager.ApplyResources(appearance4.FontData, "appearance4.FontData");
            manager.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData";
            column.CellAppearance = appearance4;
            column.Key = "Spalte";
            set.Columns.Add(column);
            set.Key = "Anlagen";
            this.treeSystems.ColumnSettings.ColumnSets.Add(set);
            this.treeSystems.ColumnSettings.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            this.treeSystems.ColumnSettings.LabelPosition = Infragistics.Win.UltraWinTree.NodeLayoutLabelPosition.None;
            set2.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            set2.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            set2.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            set2.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            this.treeSystems.ColumnSettings.RootColumnSet = set2;
            this.treeSystems.ColumnSettings.ShowBandNodes = Infragistics.Win.UltraWinTree.ShowBandNodes.Never;
            this.treeSystems.ColumnSettings.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            this.treeSystems.ContextMenuStrip = this.contextMenu;
            manager.ApplyResources(this.treeSystems, "treeSystems");
            this.treeSystems.FullRowSelect = true;
            this.treeSystems.HideExpansionIndicators = Infragistics.Win.UltraWinTree.HideExpansionIndicators.Never;
            this.treeSystems.HideSelection = false;
            this.treeSystems.ImageTransparentColor = Color.Transparent;
            this.treeSystems.Name = "treeSystems";
            this.treeSystems.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.treeSystems.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Dotted;
            node.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
            node.LeftImages.Add(manager.GetObject("treeSystems.Nodes"));
            manager.ApplyResources(node, "Node0");
            node.ForceApplyResources = "";
            node2.LeftImages.Add(manager.GetObject("treeSystems.Nodes1"));
            manager.ApplyResources(node2, "Node1");
            node2.ForceApplyResources = "";
            this.treeSystems.Nodes.AddRange(new UltraTreeNode[] { node, node2 });
            appearance5.ForeColor = Color.Black;
            manager.ApplyResources(appearance5.FontData, "appearance5.FontData");
            manager.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData";
            override2.ActiveNodeAppearance = appearance5;
            appearance6.ForeColor = Color.Black;
            manager.ApplyResources(appearance6.FontData, "appearance6.FontData");
            manager.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData";
            override2.SelectedNodeAppearance = appearance6;
            this.treeSystems.Override = override2;
            this.treeSystems.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.Vertical;
            this.treeSystems.SelectionBehavior = Infragistics.Win.UltraWinTree.SelectionBehavior.Select;
            this.treeSystems.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.FreeForm;
            this.treeSystems.AfterSelect += new AfterNodeSelectEventHandler(this.treeSystems_AfterSelect);
            this.treeSystems.MouseDown += new MouseEventHandler(this.treeSystems_MouseDown);
            ToolStripItemCollection items = this.contextMenu.Items;
            ToolStripItem[] toolStripItems = new ToolStripItem[] { this.menuAddSystem, this.menuRemoveSystem };
            items.AddRange(toolStripItems);
            this.contextMenu.Name = "contextMenu";
            manager.ApplyResources(this.contextMenu, "contextMenu");
            this.contextMenu.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenu_Opening);
            this.menuAddSystem.Name = "menuAddSystem";
            manager.ApplyResources(this.menuAddSystem, "menuAddSystem");
            this.menuAddSystem.Click += new EventHandler(this.AddSystem_Click);
            this.menuRemoveSystem.Name = "menuRemoveSystem";
            manager.ApplyResources(this.menuRemoveSystem, "menuRemoveSystem");
            this.menuRemoveSystem.Click += new EventHandler(this.RemoveSystem_Click);
            this.toolStrip.BackColor = Color.White;
            ToolStripItemCollection items2 = this.toolStrip.Items;
            toolStripItems = new ToolStripItem[] { this.btnAddSystem, this.btnRemoveSystem };
            items2.AddRange(toolStripItems);
            this.toolStrip.LayoutStyle = ToolStripLayoutStyle.Flow;
            manager.ApplyResources(this.toolStrip, "toolStrip");
            this.toolStrip.Name = "toolStrip";
            this.toolStrip.RenderMode = ToolStripRenderMode.System;
            this.btnAddSystem.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.btnAddSystem.Image = Images.anlage_hinzufuegen;
            manager.ApplyResources(this.btnAddSystem, "btnAddSystem");
            this.btnAddSystem.Name = "btnAddSystem";
            this.btnAddSystem.Click += new EventHandler(this.AddSystem_Click);
            this.btnRemoveSystem.DisplayStyle = ToolStripItemDisplayStyle.Image;
            this.btnRemoveSystem.Image = Images.anlage_entfernen;
            manager.ApplyResources(this.btnRemoveSystem, "btnRemoveSystem");
            this.btnRemoveSystem.Name = "btnRemoveSystem";
            this.btnRemoveSystem.Click += new EventHandler(this.RemoveSystem_Click);
            this.panelDetails.Controls.Add(this.detailsLayout);
            manager.ApplyResources(this.panelDetails, "panelDetails");
            this.panelDetails.Name = "panelDetails";
            manager.ApplyResources(this.detailsLayout, "detailsLayout");
            this.detailsLayout.Controls.Add(this.groupInverterSelection, 1, 0);
            this.detailsLayout.Controls.Add(this.panelTable, 1, 2);
            this.detailsLayout.Controls.Add(this.groupOptions, 1, 7);
            this.detailsLayout.Controls.Add(this.groupModuleAreas, 1, 5);
            this.detailsLayout.Controls.Add(this.panelSeparator, 1, 4);
            this.detailsLayout.Name = "detailsLayout";
            this.groupInverterSelection.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.FlatControlDark;
            this.detailsLayout.SetColumnSpan(this.groupInverterSelection, 3);
            appearance7.BorderColor = System.Drawing.SystemColors.ControlDark;
            manager.ApplyResources(appearance7.FontData, "appearance7.FontData");
            manager.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData";
            this.groupInverterSelection.ContentAreaAppearance = appearance7;
            this.groupInverterSelection.Controls.Add(this.linkInverterSelection);
            this.groupInverterSelection.Controls.Add(this.btnTable);
            this.groupInverterSelection.Controls.Add(this.lblTable);
            this.groupInverterSelection.Controls.Add(this.lblAutomatic);
            this.groupInverterSelection.Controls.Add(this.btnAutomatic);
            manager.ApplyResources(this.groupInverterSelection, "groupInverterSelection");
            this.groupInverterSelection.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.groupInverterSelection.Name = "groupInverterSelection";
            appearance8.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            manager.ApplyResources(appearance8.FontData, "appearance8.FontData");
            manager.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "ForeColor|FontData";
            this.linkInverterSelection.Appearance = appearance8;
            manager.ApplyResources(this.linkInverterSelection, "linkInverterSelection");
            appearance9.Cursor = Cursors.Hand;
            manager.ApplyResources(appearance9.FontData, "appearance9.FontData");
            manager.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "Cursor|FontData";
            this.linkInverterSelection.HotTrackLinkAppearance = appearance9;
            this.linkInverterSelection.Name = "linkInverterSelection";
            this.linkInverterSelection.TabStop = true;
            this.linkInverterSelection.UnderlineLinks = Infragistics.Win.FormattedLinkLabel.UnderlineLink.OnHotTracking;
            this.linkInverterSelection.LinkClicked += new Infragistics.Win.FormattedLinkLabel.LinkClickedEventHandler(this.linkInverterSelection_LinkClicked);
            this.btnTable.Image = Images.tabelle;
            manager.ApplyResources(this.btnTable, "btnTable");
            this.btnTable.Name = "btnTable";
            this.toolTip.SetToolTip(this.btnTable, manager.GetString("btnTable.ToolTip"));
            this.btnTable.UseVisualStyleBackColor = true;
            this.btnTable.Click += new EventHandler(this.btnTable_Click);
            manager.ApplyResources(this.lblTable, "lblTable");
            this.lblTable.Name = "lblTable";
            manager.ApplyResources(this.lblAutomatic, "lblAutomatic");
            this.lblAutomatic.Name = "lblAutomatic";
            manager.ApplyResources(this.btnAutomatic, "btnAutomatic");
            this.btnAutomatic.Name = "btnAutomatic";
            this.toolTip.SetToolTip(this.btnAutomatic, manager.GetString("btnAutomatic.ToolTip"));
            this.btnAutomatic.UseVisualStyleBackColor = true;
            this.btnAutomatic.Click += new EventHandler(this.btnAutomatic_Click);
            manager.ApplyResources(this.panelTable, "panelTable");
            this.detailsLayout.SetColumnSpan(this.panelTable, 3);
            this.panelTable.Name = "panelTable";
            this.groupOptions.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.FlatControlDark;
            this.detailsLayout.SetColumnSpan(this.groupOptions, 3);
            this.groupOptions.Controls.Add(this.lblFavorites);
            this.groupOptions.Controls.Add(this.linkFavorites);
            this.groupOptions.Controls.Add(this.chkOnlyFavorites);
            this.groupOptions.Controls.Add(this.linkConstraints);
            this.groupOptions.Controls.Add(this.linkCheckSystem);
            manager.ApplyResources(this.groupOptions, "groupOptions");
            appearance10.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            manager.ApplyResources(appearance10.FontData, "appearance10.FontData");
            manager.ApplyResources(appearance10, "appearance10");
            appearance10.ForceApplyResources = "ForeColor|FontData";
            this.groupOptions.HeaderAppearance = appearance10;
            this.groupOptions.Name = "groupOptions";
            manager.ApplyResources(this.lblFavorites, "lblFavorites");
            this.lblFavorites.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblFavorites.Name = "lblFavorites";
            manager.ApplyResources(appearance11.FontData, "appearance11.FontData");
            appearance11.ForceApplyResources = "FontData";
            this.linkFavorites.Appearance = appearance11;
            appearance12.Cursor = Cursors.Hand;
            this.linkFavorites.HotTrackLinkAppearance = appearance12;
            manager.ApplyResources(this.linkFavorites, "linkFavorites");
            this.linkFavorites.Name = "linkFavorites";
            this.linkFavorites.TabStop = true;
            this.linkFavorites.UnderlineLinks = Infragistics.Win.FormattedLinkLabel.UnderlineLink.OnHotTracking;
            this.linkFavorites.LinkClicked += new Infragistics.Win.FormattedLinkLabel.LinkClickedEventHandler(this.linkFavorites_LinkClicked);
            manager.ApplyResources(this.chkOnlyFavorites, "chkOnlyFavorites");
            this.chkOnlyFavorites.Name = "chkOnlyFavorites";
            this.chkOnlyFavorites.UseVisualStyleBackColor = true;
            this.chkOnlyFavorites.CheckedChanged += new EventHandler(this.chkOnlyFavorites_CheckedChanged);
            manager.ApplyResources(this.linkConstraints, "linkConstraints");
            this.linkConstraints.Name = "linkConstraints";
            this.linkConstraints.TabStop = true;
            this.linkConstraints.Click += new EventHandler(this.linkConstraints_Click);
            manager.ApplyResources(this.linkCheckSystem, "linkCheckSystem");
            this.linkCheckSystem.Name = "linkCheckSystem";
            this.linkCheckSystem.TabStop = true;
            this.linkCheckSystem.Click += new EventHandler(this.linkCheckSystem_Click);
            this.groupModuleAreas.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.FlatControlDark;
            this.detailsLayout.SetColumnSpan(this.groupModuleAreas, 3);
            manager.ApplyResources(this.groupModuleAreas, "groupModuleAreas");
            this.groupModuleAreas.Name = "groupModuleAreas";
            this.panelSeparator.BackColor = Color.Silver;
            this.detailsLayout.SetColumnSpan(this.panelSeparator, 3);
            manager.ApplyResources(this.panelSeparator, "panelSeparator");
            this.panelSeparator.Name = "panelSeparator";
            this.toolStripSeparator.Name = "toolStripSeparator";
            manager.ApplyResources(this.toolStripSeparator, "toolStripSeparator");
            this.toolStripButton1.DisplayStyle = ToolStripItemDisplayStyle.Image;
            manager.ApplyResources(this.toolStripButton1, "toolStripButton1");
            this.toolStripButton1.Name = "toolStripButton1";
            this.toolStripButton2.DisplayStyle = ToolStripItemDisplayStyle.Image;
            manager.ApplyResources(this.toolStripButton2, "toolStripButton2");
            this.toolStripButton2.Name = "toolStripButton2";
            this.toolStripButton3.DisplayStyle = ToolStripItemDisplayStyle.Image;
            manager.ApplyResources(this.toolStripButton3, "toolStripButton3");
            this.toolStripButton3.Name = "toolStripButton3";
            this.toolStripButton4.DisplayStyle = ToolStripItemDisplayStyle.Image;
            manager.ApplyResources(this.toolStripButton4, "toolStripButton4");
            this.toolStripButton4.Name = "toolStripButton4";
            manager.ApplyResources(this.mainLayout, "mainLayout");
            this.mainLayout.Controls.Add(this.groupMain, 1, 2);
            this.mainLayout.Controls.Add(this.lblMultipleAreasHint, 1, 5);
            this.mainLayout.Name = "mainLayout";
            this.groupMain.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.Office2003;
            this.mainLayout.SetColumnSpan(this.groupMain, 4);
            this.groupMain.Controls.Add(this.splitContainer);
            manager.ApplyResources(this.groupMain, "groupMain");
            this.groupMain.Name = "groupMain";
            this.mainLayout.SetRowSpan(this.groupMain, 3);
            this.mainLayout.SetColumnSpan(this.lblMultipleAreasHint, 4);
            manager.ApplyResources(this.lblMultipleAreasHint, "lblMultipleAreasHint");
            this.lblMultipleAreasHint.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMultipleAreasHint.Name = "lblMultipleAreasHint";
            manager.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.SystemColors.HighlightText;
            this.Controls.Add(this.mainLayout);
            this.Name = "ucInverters";
            this.Tag = "PV, übersicht, PV, Anlage, Eldanor, Wechselrichter";
            this.HelpRequested += new HelpEventHandler(this.ucInverters_HelpRequested);
            this.Leave += new EventHandler(this.ucInverters_Leave);
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel1.PerformLayout();
            this.splitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize) this.splitContainer).EndInit();
            this.splitContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize) this.treeSystems).EndInit();
            this.contextMenu.ResumeLayout(false);
            this.toolStrip.ResumeLayout(false);
            this.toolStrip.PerformLayout();
            this.panelDetails.ResumeLayout(false);
            this.detailsLayout.ResumeLayout(false);
            this.detailsLayout.PerformLayout();
            ((System.ComponentModel.ISupportInitialize) this.groupInverterSelection).EndInit();
            this.groupInverterSelection.ResumeLayout(false);
            this.groupInverterSelection.PerformLayout();
            ((System.ComponentModel.ISupportInitialize) this.groupOptions).EndInit();
            this.groupOptions.ResumeLayout(false);
            this.groupOptions.PerformLayout();
            ((System.ComponentModel.ISupportInitialize) this.groupModuleAreas).EndInit();
            this.mainLayout.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize) this.groupMain).EndInit();
            this.groupMain.ResumeLayout(false);
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Passes the caption to the base page. InitializeComponent creates the components
        /// container, which later holds the context menu and tooltip for disposal.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public ucInverters(string caption)
            : base(caption)
        {
            this.components = null;
            this.InitializeComponent();
        }

        /// <summary>
        /// Only stores the value in its field. The favorites checkbox takes its state from the
        /// Favorites settings in UpdatePage, not from this property.
        /// </summary>
        public bool OnlyFavorites
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return this.onlyFavorites; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { this.onlyFavorites = value; }
        }

        /// <summary>
        /// The wiring table is the first child of panelTable, placed there by InitPage. Before
        /// InitPage has run, Controls[0] throws because the panel is empty. If the child is some
        /// other control type, the result is null.
        /// </summary>
        private ucVerschaltungsTabelle tabelle
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return this.panelTable.Controls[0] as ucVerschaltungsTabelle; }
        }

        /// <summary>
        /// Opens the check dialog for the whole wiring list, keyed by the module field of the first
        /// selected area, so at least one area must be selected. LoadTable shows this link only
        /// while a system is selected. The dialog is disposed by the using block.
        /// </summary>
        private void linkCheckSystem_Click(object sender, EventArgs e)
        {
            using (FormVSUeberpruefung form = new FormVSUeberpruefung(this.GetVerschaltungen(), this.GetSelectedAreas()[0].ModulfeldId, this.GetAreaList()))
            {
                form.ShowDialog();
            }
        }

        /// <summary>
        /// Asks the database for a default inverter for the number of selected areas. If there is
        /// none, only a message is shown. Otherwise the wirings of all selected nodes are removed
        /// and one new wiring is generated over all selected areas. The index returned by
        /// GenerateAnlagenWr becomes selectedRowIndex, so the rebuilt tree selects it.
        /// UpdateToolbar enables this action only when two or more nodes are selected.
        /// </summary>
        private void AddSystem_Click(object sender, EventArgs e)
        {
            this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
            Products_PVInvGridConn conn = new DatabaseWrapper().DefaultInverter(this.GetSelectedAreas().Count);
            if (conn == null)
            {
                MessageBox.Show(Resources.RS_KeineBatterieWRVerschaltung);
                this.Cursor = Cursors.Default;
            }
            else
            {
                this.GetVerschaltungen().RemoveVs(this.GetSelectedSystems());
                this.SetSelectedRowIndex(this.GetVerschaltungen().GenerateAnlagenWr(this.GetSelectedAreas(), conn, this.GetAreaList()));
                this.UpdatePage();
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Calls New on the wiring list for every area of the selected system, then removes the
        /// system itself and rebuilds the tree. The areas are read while the system is still in the
        /// list. UpdateToolbar enables this action only when exactly one node is selected and its
        /// system IsAnlagenWr.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void RemoveSystem_Click(object sender, EventArgs e)
        {
            this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
            PvSystem system = this.GetSelectedSystem();
            foreach (Guid areaId in this.GetSelectedSystem().ConnectedModulAreaIDs)
            {
                this.GetVerschaltungen().New(areaId);
            }
            this.GetVerschaltungen().Remove(system);
            this.UpdatePage();
            this.Cursor = Cursors.Default;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void AnlagenWrDeleteAllowed(bool isAllowed)
        {
            // Index 1 is the remove entry in both the tool strip and the context menu, following
            // the order in which InitializeComponent adds them.
            this.toolStrip.Items[1].Enabled = isAllowed;
            this.contextMenu.Items[1].Enabled = isAllowed;
        }

        /// <summary>
        /// Updates the selected node in place instead of rebuilding the tree. The new system
        /// replaces the list entry at GetSelectedSystemIndex, becomes the node's Tag and sets its
        /// status image. A node must be selected, since SelectedNodes[0] is read. Table row 2 is
        /// resized to the table's preferred height plus 2 pixels, the same sizing that LoadTable
        /// uses.
        /// </summary>
        public void ChangedVerschaltung(PvSystem newSystem)
        {
            UltraTreeNode selectedNode = this.treeSystems.SelectedNodes[0];
            this.GetVerschaltungen()[this.GetSelectedSystemIndex()] = newSystem;
            selectedNode.Tag = newSystem;
            selectedNode.Cells[0].Appearance.Image = this.GetStatusImage(this.GetSelectedAreas(), newSystem);
            this.detailsLayout.RowStyles[2].Height = (float) (this.panelTable.Controls[0].PreferredSize.Height + 2);
            this.linkCheckSystem.Visible = this.HasSelectedSystem();
            this.UpdateStatus();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        private void InitPage()
        {
            // Calls the base page's LoadPage, not this class's override, which itself calls
            // InitPage and would loop.
            base.LoadPage();
            ucVerschaltungsTabelle table = new ucVerschaltungsTabelle
            {
                InverterView = this
            };
            // Any previous table is detached and disposed, so exactly one table is left in
            // panelTable for the tabelle property to find.
            ClearAndDispose(this.panelTable.Controls);
            this.panelTable.Controls.Add(table);
            table.Dock = DockStyle.Fill;
            this.ApplyFeatureSettings();
            this.splitContainer.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            this.splitContainer.Panel1.BackColor = ColorsPV.Instance.BackGround;
            this.splitContainer.Panel2.BackColor = ColorsPV.Instance.BackGround;
            this.toolStrip.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            this.panelSeparator.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            this.groupMain.ContentAreaAppearance.BorderColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            this.groupInverterSelection.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.FlatControlDark;
            this.groupModuleAreas.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.FlatControlDark;
            this.groupOptions.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.FlatControlDark;
            this.StyleLink(this.linkConstraints);
            this.StyleLink(this.linkCheckSystem);
            this.StyleLink(this.linkInverterSelection);
            this.StyleLink(this.linkFavorites);
            this.lblMultipleAreasHint.Font = GuiConfig.Instance.SmallFont;
            // Resets the row index so that the next FillTree starts its selection search at the
            // first node.
            this.SetSelectedRowIndex(0);
        }

        /// <summary>
        /// When multiple areas are turned off, the hint, the add/remove buttons and both menu items
        /// are hidden, and the menu texts are also emptied. AddAllowed and AnlagenWrDeleteAllowed
        /// still set the Enabled state of the hidden items.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void ApplyFeatureSettings()
        {
            bool isMulti = FeatureSettings.Inst.WithMultipleAreas;
            this.lblMultipleAreasHint.Visible = isMulti;
            this.btnAddSystem.Visible = isMulti;
            this.btnRemoveSystem.Visible = isMulti;
            if (!isMulti)
            {
                this.menuAddSystem.Text = string.Empty;
                this.menuRemoveSystem.Text = string.Empty;
            }
            this.menuAddSystem.Visible = isMulti;
            this.menuRemoveSystem.Visible = isMulti;
        }

        /// <summary>
        /// Returns a red X as soon as the areas' module count does not equal the system's
        /// Modulanzahl. Otherwise each inverter is validated against its own connected areas. As
        /// long as every inverter is green, flag stays true. After the first non-green inverter,
        /// flag stays false, and that inverter and every later one must pass IsOrange, or the
        /// result is a red X. Example: green, orange, orange gives a yellow tick; green, failing
        /// both gives a red X. With no inverters and matching counts, the result is a green tick.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private Image GetStatusImage(ModuleAreaList areas, PvSystem pvSystem)
        {
            bool flag = true;
            bool flag2 = true;
            bool flag3 = areas.IsEqual(pvSystem.Modulanzahl);
            if (!flag3)
            {
                return Images.RotesX;
            }
            foreach (WrObj obj2 in pvSystem)
            {
                ValidationWr validation = new ValidationWr(obj2, this.GetAreaList().AreaList(obj2.ConnectedModulAreaIDs));

                flag = flag && validation.IsGreen();
                if (!flag)
                {
                    flag2 = flag2 && validation.IsOrange();
                    if (!flag2)
                    {
                        return Images.RotesX;
                    }
                }
            }
            return flag ? Images.GruenerHaken : Images.GelberHaken;
        }

        /// <summary>
        /// The table gets the current selection, the selected system (which may be null) and both
        /// lists. Row 2 is then sized to the table's preferred height plus 2 pixels, and the module
        /// area box is rebuilt for the same selection.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void LoadTable()
        {
            this.tabelle.LoadTable(GetSelectedAreas(), GetSelectedSystem(), GetVerschaltungen(), GetAreaList());
            this.linkCheckSystem.Visible = this.HasSelectedSystem();
            this.detailsLayout.RowStyles[2].Height = (float) (this.tabelle.PreferredSize.Height + 2);
            FillModuleAreas();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void FillModuleAreas()
        {
            // Old content is detached now and disposed later; see ClearAndDispose.
            ClearAndDispose(this.groupModuleAreas.Controls);
            Panel panel = new Panel
            {
                Height = 20
            };
            // The caption is plural when more than one area is selected, and singular for one or
            // none.
            Label label = new Label
            {
                Text = ((this.GetSelectedAreas().Count > 1) ? Resources.RS_Modulflaechen : Resources.RS_Modulflaeche) + ":",
                AutoSize = true,
                ForeColor = SystemColors.ControlDarkDark
            };
            panel.Controls.Add(label);
            ModuleAreaTable moduleAreaControl = new ModuleAreaTable();
            moduleAreaControl.FillTable(this, this.GetSelectedAreas());
            // Row 5 gets the header height, the area table height and 8 pixels of spacing. For
            // example, with a 60-pixel table: 20 + 60 + 8 = 88.
            this.detailsLayout.RowStyles[5].Height = panel.Height + moduleAreaControl.Height + 8;
            // The table is added before the header panel. With both docked to Top, WinForms docks
            // the later-added panel first, so the header sits above the table.
            this.groupModuleAreas.Controls.Add(moduleAreaControl);
            this.groupModuleAreas.Controls.Add(panel);
            panel.Dock = DockStyle.Top;
            moduleAreaControl.Dock = DockStyle.Top;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void contextMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Uses the selection count recorded at the last mouse down on the tree, so the menu
            // does not open when nothing was selected.
            e.Cancel = !this.contextMenuAllowed;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public override void LoadPage()
        {
            // Loads from the global model: the PV module's fields as areas and the inverter data's
            // wirings.
            this.LoadPage(ModelClass.Instance.PVModule.Modulfelder, ModelClass.Instance.InverterData.Verschaltungen);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void LoadPage(ModuleAreaList areaList, VerschaltungsListe verschaltungen)
        {
            // The fields must be set before UpdatePage, because FillTree reads both lists.
            this.SetAreaList(areaList);
            this.SetVerschaltungen(verschaltungen);
            // InitPage must come before UpdatePage so that the table exists and selectedRowIndex
            // is reset before the tree is filled.
            this.InitPage();
            this.UpdatePage();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void treeSystems_AfterSelect(object sender, SelectEventArgs e)
        {
            int count = this.treeSystems.SelectedNodes.Count;
            this.panelDetails.Enabled = count <= 1;
            if (count != 0)
            {
                if (count == 1)
                {
                    if (this.HasSelectedSystem())
                    {
                        this.SetSelectedRowIndex(this.GetSelectedSystemIndex());
                    }
                    this.tabelle.NameListForCompany = null;
                    this.LoadTable();
                }
                this.UpdateToolbar(count);
            }
        }

        /// <summary>
        /// Converts the selected node's position into an index among nodes that carry a system, by
        /// subtracting every earlier node whose Tag is null. Example: nodes [system A, no system,
        /// system B] with B selected gives 2 − 1 = 1. ChangedVerschaltung uses this as an index
        /// into the wiring list, so the list order is taken to match the tree order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private int GetSelectedSystemIndex()
        {
            UltraTreeNode selectedNode = this.treeSystems.SelectedNodes[0];
            int num = selectedNode.Index;
            for (int i = 0; i < selectedNode.Index; i++)
            {
                if (this.treeSystems.Nodes[i].Tag == null)
                {
                    num--;
                }
            }
            return num;
        }

        /// <summary>
        /// Example: with three nodes selected, add is enabled and remove is disabled. With one node
        /// whose system IsAnlagenWr, remove is enabled and add is disabled.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void UpdateToolbar(int num)
        {
            bool flag = this.HasSelectedSystem() && this.GetSelectedSystem().IsAnlagenWr;
            this.AnlagenWrDeleteAllowed(flag && (num == 1));
            this.AddAllowed(num > 1);
        }

        private void ClearAndDispose(Control.ControlCollection controls)
        {
            // The controls are copied out before Clear, because Clear leaves the collection empty.
            // BeginInvoke needs a window handle, so without one the old controls are disposed at
            // once.
            Control[] old = new Control[controls.Count];
            controls.CopyTo(old, 0);
            controls.Clear();
            // Released after the current message: a renamed area reloads the module areas from
            // the grid's own end-edit event.
            Action release = () =>
            {
                foreach (Control control in old)
                {
                    control.Dispose();
                }
            };
            if (this.IsHandleCreated) this.BeginInvoke(release); else release();
        }

        private void AddAllowed(bool isAllowed)
        {
            // Index 0 is the add entry in both the tool strip and the context menu.
            this.toolStrip.Items[0].Enabled = isAllowed;
            this.contextMenu.Items[0].Enabled = isAllowed;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private bool HasSelectedSystem()
        {
            return (this.GetSelectedSystem() != null);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void StyleLink(UltraFormattedLinkLabel label)
        {
            label.LinkAppearance.ForeColor = Color.FromArgb(0x29, 0x69, 0xa3);
            label.ActiveLinkAppearance.ForeColor = label.LinkAppearance.ForeColor;
            label.VisitedLinkAppearance.ForeColor = label.LinkAppearance.ForeColor;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void treeSystems_MouseDown(object sender, MouseEventArgs e)
        {
            this.contextMenuAllowed = this.treeSystems.SelectedNodes.Count != 0;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private ModuleAreaList GetSelectedAreas()
        {
            ModuleAreaList list = new ModuleAreaList();
            foreach (UltraTreeNode node in this.treeSystems.SelectedNodes)
            {
                if (node == null) continue;
                list.AddRange(node.Cells[0].Tag as List<ModuleArea>);
            }
            return list;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void StyleLink(LinkLabel label)
        {
            label.VisitedLinkColor = (label.LinkColor = label.ActiveLinkColor = Color.FromArgb(0x29, 0x69, 0xa3));
            label.LinkBehavior = LinkBehavior.AlwaysUnderline;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void FillTree()
        {
            this.treeSystems.Nodes.Clear();
            this.treeSystems.Override.SelectionType = SelectType.Default;
            this.treeSystems.Override.BorderStyleNode = UIElementBorderStyle.Solid;
            this.treeSystems.Override.NodeAppearance.BorderColor = Color.Transparent;
            List<Guid> mainList = new List<Guid>();
            foreach (ModuleArea area in this.GetAreaList())
            {
                if (mainList.Contains(area.ModulfeldId))
                {
                    continue;
                }
                PvSystem pvSystem = this.GetVerschaltungen().VsForModulArea(area.ModulfeldId);
                bool flag = pvSystem != null;
                ModuleAreaList areas = flag ? this.GetAreaList().AreaList(pvSystem.ConnectedModulAreaIDs) : new ModuleAreaList { area };
                if (flag)
                {
                    mainList.AddRange(pvSystem.ConnectedModulAreaIDs);
                }
                else if (this.treeSystems.SelectedNodes.Count == 0)
                {
                    this.SetSelectedRowIndex(this.GetSelectedRowIndex() + 1);
                }
                UltraTreeNode node = this.treeSystems.Nodes.Add(areas[0].ModulfeldId.ToString(), areas.Bezeichnung);
                node.Override.ColumnSet = this.treeSystems.ColumnSettings.ColumnSets["Anlagen"];
                node.Cells[0].Appearance.Image = flag ? this.GetStatusImage(areas, pvSystem) : null;
                node.Cells[0].Value = areas.Bezeichnung;
                node.Expanded = true;
                node.Cells[0].Tag = areas;
                node.Tag = pvSystem;
                node.Selected = (node.Index == this.GetSelectedRowIndex());
            }
            if (this.treeSystems.SelectedNodes.Count == 0)
            {
                this.treeSystems.Nodes[0].Selected = true;
            }
            GuiConfig.SizeUltraTree(this.treeSystems);
        }

        private void ucInverters_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs e)
        {
            new ConfigController().ShowHelp(HelpIDs.Wechselrichter);
        }

        private void ucInverters_Leave(object sender, System.EventArgs e)
        {
            this.tabelle.CompanyList = null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetAreaList(ModuleAreaList value)
        {
            // The accessors below only read and write the backing fields.
            this.areaList = value;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private ModuleAreaList GetAreaList()
        {
            return this.areaList;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetVerschaltungen(VerschaltungsListe value)
        {
            this.verschaltungen = value;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private VerschaltungsListe GetVerschaltungen()
        {
            return this.verschaltungen;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private List<PvSystem> GetSelectedSystems()
        {
            List<PvSystem> list = new List<PvSystem>();
            foreach (UltraTreeNode node in this.treeSystems.SelectedNodes)
            {
                if (node == null)
                {
                    continue;
                }
                if (node.Tag == null)
                {
                    continue;
                }
                list.Add(node.Tag as PvSystem);
            }
            return list;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private PvSystem GetSelectedSystem()
        {
            PvSystem pvSystem = null;

            foreach (UltraTreeNode node in this.treeSystems.SelectedNodes)
            {
                if (node == null)
                {
                    continue;
                }
                if (node.Tag == null)
                {
                    continue;
                }
                pvSystem = node.Tag as PvSystem;
            }
            return pvSystem;
        }

        /// <summary>
        /// The result is kept after the using block disposes the form. Only OK rebuilds the page
        /// and resends the collected errors.
        /// </summary>
        private void linkConstraints_Click(object sender, System.EventArgs e)
        {
            DialogResult result;
            using (FormRandbedingungen form = new FormRandbedingungen(this.GetAreaList()))
            {
                result = form.ShowDialog();
            }
            if (!(result == DialogResult.OK))
            {
                return;
            }
            this.UpdatePage();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// Checks the stored inverter selection against the database and resets the configurator's
        /// tolerance. It then shows a non-modal progress form; DoEvents lets the form paint before
        /// the long calculation runs on the UI thread.
        /// </summary>
        private void btnAutomatic_Click(object sender, System.EventArgs e)
        {
            this.Cursor = ColorsPV.Instance.GardazoWaitCursor;

            new DatabaseWrapper().SelectedInvertersStillExists();
            AutomaticConfigurator configurator = AutomaticConfigurator.GetInstance();
            configurator.SetDefaultTolerance();

            FormMessage msg = new FormMessage(IniObj.Instance.LastSelectedInverters.Count, GetSelectedAreas().Count);

            msg.Show();
            msg.BeginFirstStep();

            System.Windows.Forms.Application.DoEvents();

            // A failed calculation and a calculation with zero variants both end with the same
            // message.
            if (!configurator.CalculateAllVariants(GetSelectedAreas(), 
                new DatabaseWrapper().AllInverters(true, GetSelectedAreas()), msg) || (configurator.VariantCount() == 0))
            {
                MessageBox.Show(Resources.RS_EsWurdenKeinePassendenWechselrichterkonfigurationenErmittelt);
                this.Cursor = Cursors.Default;
            }
            else
            {
                // The best variant is loaded from the database. It is inserted into the wiring
                // list only when the selected node had no system; ChangedVerschaltung then writes
                // it at the selected index and updates the node.
                AutomaticPvSystem system = configurator.GetBestVariant();
                new DatabaseWrapper().LoadVerschaltung(system);
                if (!this.HasSelectedSystem())
                {
                    this.GetVerschaltungen().InsertVs(this.GetAreaList(), system);
                }
                this.ChangedVerschaltung(system);
                this.tabelle.CompanyList = null;
                this.LoadTable();
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// The wait cursor is shown only while the dialog is built from the selected areas and the
        /// other wirings. An OK result with no wiring changes nothing. The dialog is disposed on
        /// every path.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void btnTable_Click(object sender, System.EventArgs e)
        {
            this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
            FormVerschaltung f = new FormVerschaltung(this.GetSelectedAreas(), this.GetVerschaltungen().Other(this.GetSelectedSystem()));
            this.Cursor = Cursors.Default;
            if (f.ShowDialog() == DialogResult.OK)
            {
                if (f.Verschaltung == null)
                {
                    f.Dispose();
                    return;
                }
                if (!this.HasSelectedSystem())
                {
                    this.GetVerschaltungen().InsertVs(this.GetAreaList(), f.Verschaltung);
                }
                this.ChangedVerschaltung(f.Verschaltung);
                this.LoadTable();
            }
            f.Dispose();
        }

        /// <summary>
        /// Checks the stored inverter selection, opens the inverter choice for the selected areas,
        /// and resets the table's company list.
        /// </summary>
        private void linkInverterSelection_LinkClicked(object sender, Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs e)
        {
            DatabaseWrapper wrapper = new DatabaseWrapper();
            wrapper.SelectedInvertersStillExists();
            wrapper.WechselrichterAuswahl(this.GetSelectedAreas());
            this.tabelle.CompanyList = null;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void SetSelectedRowIndex(int value)
        {
            this.selectedRowIndex = value;
        }

        /// <summary>
        /// Writes the checkbox state to the config file and reloads the table. Because UpdatePage
        /// sets Checked from the same config, that assignment also runs this handler whenever it
        /// changes the value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private void chkOnlyFavorites_CheckedChanged(object sender, EventArgs e)
        {
            this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
            Favorites favorites = new Favorites();
            favorites.OnlyWithFavoritesInv = this.chkOnlyFavorites.Checked;

            favorites.WriteToConfigFile();

            this.tabelle.CompanyList = null;
            this.LoadTable();
            this.Cursor = Cursors.Default;
        }


        /// <summary>
        /// Rebuilds the tree, syncs the favorites checkbox from the config, then refreshes the
        /// status and sends the collected errors.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void UpdatePage()
        {
            this.FillTree();
            Favorites favorites = new Favorites();
            this.chkOnlyFavorites.Checked = favorites.OnlyWithFavoritesInv;
            this.UpdateStatus();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private int GetSelectedRowIndex()
        {
            return this.selectedRowIndex;
        }

        /// <summary>
        /// Opens favorites setup for the inverter product type. The "only favorites" checkbox is
        /// enabled only if the favorites company list is not empty afterwards.
        /// </summary>
        private void linkFavorites_LinkClicked(object sender, Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs e)
        {
            PVDBViewLoader loader = new PVDBViewLoader();
            loader.ConfigureFavorites(DBProductTypeInfo.InvGridConId);
            this.chkOnlyFavorites.Enabled = new DatabaseWrapper().CompanyList(true).Count > 0;
        }

        /// <summary>
        /// The components container holds the context menu and tooltip; the child controls are
        /// disposed by the base class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region fields
        /// <summary>
        /// Positions of the remove and add entries in both toolStrip and contextMenu.
        /// </summary>
        private const int DeleteItemIndex = 1;
        private const int AddItemIndex = 0;

        /// <summary>
        /// Set on tree mouse down; false stops the context menu from opening.
        /// </summary>
        private bool contextMenuAllowed;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TableLayoutPanel mainLayout;
        private System.Windows.Forms.SplitContainer splitContainer;
        private System.Windows.Forms.ContextMenuStrip contextMenu;
        private System.Windows.Forms.ToolStrip toolStrip;
        private System.Windows.Forms.ToolStripButton toolStripButton1;
        private System.Windows.Forms.ToolStripButton toolStripButton2;
        private System.Windows.Forms.ToolStripButton toolStripButton3;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator;
        private System.Windows.Forms.ToolStripButton toolStripButton4;
        private Infragistics.Win.Misc.UltraGroupBox groupMain;
        private System.Windows.Forms.Panel panelDetails;
        private System.Windows.Forms.TableLayoutPanel detailsLayout;
        private System.Windows.Forms.ToolStripButton btnAddSystem;
        private System.Windows.Forms.ToolStripButton btnRemoveSystem;
        private System.Windows.Forms.ToolStripMenuItem menuAddSystem;
        private System.Windows.Forms.ToolStripMenuItem menuRemoveSystem;
        private System.Windows.Forms.Label lblMultipleAreasHint;
        private System.Windows.Forms.LinkLabel linkConstraints;
        private System.Windows.Forms.Panel panelTable;
        private System.Windows.Forms.LinkLabel linkCheckSystem;
        private System.Windows.Forms.Label lblAutomatic;
        private System.Windows.Forms.Button btnAutomatic;
        private Infragistics.Win.UltraWinTree.UltraTree treeSystems;
        private Infragistics.Win.Misc.UltraGroupBox groupInverterSelection;
        private System.Windows.Forms.Button btnTable;
        private System.Windows.Forms.Label lblTable;
        private Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel linkInverterSelection;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.CheckBox chkOnlyFavorites;
        private Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel linkFavorites;
        private Infragistics.Win.Misc.UltraGroupBox groupOptions;
        private Infragistics.Win.Misc.UltraGroupBox groupModuleAreas;
        private System.Windows.Forms.Label lblFavorites;
        private System.Windows.Forms.Panel panelSeparator;
        private bool onlyFavorites;
        private VerschaltungsListe verschaltungen;
        private ModuleAreaList areaList;
        /// <summary>
        /// The node index FillTree selects. InitPage resets it to 0, FillTree advances it past
        /// unwired areas, and AddSystem_Click and treeSystems_AfterSelect overwrite it.
        /// </summary>
        private int selectedRowIndex;
        #endregion
    }
}
