// Replacement written for QuareTix PV: the Infragistics.Win.UltraWinTree tree. Nodes may show
// one text or several cells laid out by a column set, and cells can be edited, which a WinForms
// TreeView cannot do, so this is an owner-drawn scrollable control with its own node model.
// Own code, written from the project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.Layout;

namespace Infragistics.Win.UltraWinTree
{
    public enum AllowCellEdit { Default, Disabled, ReadOnly, Full }
    public enum ColumnAutoSizeMode { Default, None, VisibleNodes, AllNodes, AllNodesWithDescendants, All }
    public enum HideExpansionIndicators { Default, Never, Always, OnlyWhenNoChildren }
    public enum LayoutSizing { Default, None, Horizontal, Vertical, Both }
    public enum NodeConnectorStyle { Default, None, Dotted, Dashed, Solid, Inset }
    public enum NodeLayoutLabelPosition { Default, None, Top, Left, Right, Bottom, LabelOnly }
    public enum NodeStyle { Default, Standard, CheckBox, CheckBoxTriState, OptionButton, Synchronized }
    public enum Scrollbar { Default, None, Horizontal, Vertical, ShowIfNeeded, Both }
    public enum SelectionBehavior { Default, Select, SingleSelect, ExtendedAcrossCollections, Cell }
    public enum ShowBandNodes { Default, Always, Never, OnlyIfSiblingsExist }
    public enum CellClickAction { Default, ActivateCell, EditCell, SelectNodeOnly, EditCellSelectText }
    public enum SelectType { Default, None, Single, SingleAutoDrag, Extended, ExtendedAutoDrag }
    public enum ViewStyle { Default, Standard, OutlookExpress, Grid, FreeForm }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(UltraTreeNode node) { Node = node; }
        public UltraTreeNode Node { get; }
    }

    public class SelectEventArgs : EventArgs
    {
        public SelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
        public SelectedNodesCollection NewSelections { get; }
    }

    public class CellValueChangedEventArgs : EventArgs
    {
        public CellValueChangedEventArgs(UltraTreeNodeCell cell, object currentValue)
        {
            Cell = cell;
            CurrentValue = currentValue;
        }

        public UltraTreeNodeCell Cell { get; }
        /// <summary>The value being typed, before it is written to the cell.</summary>
        public object CurrentValue { get; }
    }

    public class BeforeCellExitEditModeEventArgs : CancelEventArgs
    {
        public BeforeCellExitEditModeEventArgs(UltraTreeNodeCell cell) { Cell = cell; }
        public UltraTreeNodeCell Cell { get; }
        /// <summary>False drops the typed value.</summary>
        public bool ApplyChanges { get; set; } = true;
    }

    public class AfterCellExitEditModeEventArgs : EventArgs
    {
        public AfterCellExitEditModeEventArgs(UltraTreeNodeCell cell) { Cell = cell; }
        public UltraTreeNodeCell Cell { get; }
        public UltraTreeNode Node => Cell.Node;
    }

    public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);
    public delegate void AfterNodeChangedEventHandler(object sender, NodeEventArgs e);
    public delegate void AfterCellExitEditModeEventHandler(object sender, AfterCellExitEditModeEventArgs e);
    public delegate void BeforeCellExitEditModeEventHandler(object sender, BeforeCellExitEditModeEventArgs e);
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);

    /// <summary>Settings of the whole tree or of one node (unset values fall back to the tree's).</summary>
    public class Override : SubObjectBase
    {
        /// <summary>
        /// Painting reads appearances, item height and spacing only from the tree's own Override.
        /// On a node's Override this stub honours just ColumnSet, CellClickAction and LabelEdit.
        /// The Infragistics tree applies such per-node settings, appearances included, to that
        /// node.
        /// </summary>
        private readonly Appearance activeNodeAppearance = new Appearance();
        private AppearanceBase activeNode, nodeApp, selectedNode;

        /// <summary>
        /// Never read when painting in this stub, where the active node of a plain text row gets
        /// only a focus rectangle; the Infragistics tree draws the active node with this
        /// appearance.
        /// </summary>
        public AppearanceBase ActiveNodeAppearance { get => activeNode ?? (activeNode = activeNodeAppearance); set => activeNode = value; }
        public AppearanceBase NodeAppearance { get => nodeApp ?? (nodeApp = new Appearance()); set => nodeApp = value; }
        public AppearanceBase SelectedNodeAppearance { get => selectedNode ?? (selectedNode = new Appearance()); set => selectedNode = value; }
        internal bool HasActiveNodeAppearance => activeNode != null;
        internal bool HasNodeAppearance => nodeApp != null;
        internal bool HasSelectedNodeAppearance => selectedNode != null;

        public UIElementBorderStyle BorderStyleNode { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public UltraTreeColumnSet ColumnSet { get; set; }
        public int ItemHeight { get; set; }
        public DefaultableBoolean LabelEdit { get; set; }
        public int NodeSpacingAfter { get; set; }
        public int NodeSpacingBefore { get; set; }
        /// <summary>
        /// Stored only. This stub draws no check boxes or option buttons, whereas the Infragistics
        /// tree shows them for the CheckBox, CheckBoxTriState and OptionButton styles.
        /// </summary>
        public NodeStyle NodeStyle { get; set; }
        public DefaultableBoolean ReserveCheckBoxSpace { get; set; }
        public DefaultableBoolean ReserveImageSpace { get; set; }
        public SelectType SelectionType { get; set; }
    }

    public class UltraTreeNodeColumnLayoutInfo
    {
        public LayoutSizing AllowCellSizing { get; set; }
        public LayoutSizing AllowLabelSizing { get; set; }
        public NodeLayoutLabelPosition LabelPosition { get; set; }
        public int LabelSpan { get; set; }
        /// <summary>
        /// Of the layout info this stub reads only PreferredCellSize.Width, with 0 or less counting
        /// as 100, and it places cells left to right in one row. Origins, spans and label settings
        /// are ignored, unlike the Infragistics tree, which lays cells and labels out by them.
        /// </summary>
        public int OriginX { get; set; }
        public int OriginY { get; set; }
        public Size PreferredCellSize { get; set; } = new Size(100, 0);
        public Size PreferredLabelSize { get; set; }
        public int SpanX { get; set; }
        public int SpanY { get; set; }
    }

    public class UltraTreeNodeColumn : SubObjectBase
    {
        private AppearanceBase cellAppearance, activeCellAppearance;

        public UltraTreeNodeColumn() { }
        public UltraTreeNodeColumn(string key) { Key = key; }

        public string Key { get; set; }
        /// <summary>
        /// Never drawn: this stub paints no column header row, while the Infragistics tree shows
        /// column headers.
        /// </summary>
        public string Text { get; set; }
        public Type DataType { get; set; } = typeof(string);
        public UltraTreeColumnSet ColumnSet { get; internal set; }
        public int Index => ColumnSet == null ? -1 : ColumnSet.Columns.IndexOf(this);

        public AppearanceBase CellAppearance { get => cellAppearance ?? (cellAppearance = new Appearance()); set => cellAppearance = value; }
        public AppearanceBase ActiveCellAppearance { get => activeCellAppearance ?? (activeCellAppearance = new Appearance()); set => activeCellAppearance = value; }
        internal bool HasCellAppearance => cellAppearance != null;

        public AllowCellEdit AllowCellEdit { get; set; }
        /// <summary>
        /// Stored only; nodes are never sorted here, unlike the Infragistics tree, which sorts by
        /// column when sorting is allowed.
        /// </summary>
        public DefaultableBoolean AllowSorting { get; set; }
        public ColumnAutoSizeMode AutoSizeMode { get; set; }
        public DefaultableBoolean CanShowExpansionIndicator { get; set; }
        public int MaxLength { get; set; }
        public UltraTreeNodeColumnLayoutInfo LayoutInfo { get; } = new UltraTreeNodeColumnLayoutInfo();

        /// <summary>Sets the preferred width to the widest cell text among the nodes <paramref name="mode"/> names.</summary>
        public void PerformAutoResize(ColumnAutoSizeMode mode)
        {
            var tree = ColumnSet?.Tree;
            int index = Index;
            if (tree == null || index < 0)
                return;
            int width = 20;
            using (var g = tree.CreateGraphics())
            {
                foreach (var node in tree.AllNodes(mode == ColumnAutoSizeMode.VisibleNodes))
                {
                    if (node.EffectiveColumnSet != ColumnSet)
                        continue;
                    string text = Convert.ToString(node.Cells[index].Value);
                    int w = TextRenderer.MeasureText(g, text, tree.Font).Width + 8 + (node.Cells[index].HasImage ? 20 : 0);
                    width = Math.Max(width, w);
                }
            }
            LayoutInfo.PreferredCellSize = new Size(width, LayoutInfo.PreferredCellSize.Height);
            tree.Invalidate();
        }
    }

    public class UltraTreeNodeColumnsCollection : IEnumerable<UltraTreeNodeColumn>
    {
        private readonly List<UltraTreeNodeColumn> columns = new List<UltraTreeNodeColumn>();
        private readonly UltraTreeColumnSet owner;

        internal UltraTreeNodeColumnsCollection(UltraTreeColumnSet owner) { this.owner = owner; }

        public int Count => columns.Count;
        public UltraTreeNodeColumn this[int index] => columns[index];
        public UltraTreeNodeColumn this[string key] => columns.Find(c => c.Key == key);

        public UltraTreeNodeColumn Add(UltraTreeNodeColumn column)
        {
            column.ColumnSet = owner;
            columns.Add(column);
            return column;
        }

        public UltraTreeNodeColumn Add(string key) => Add(new UltraTreeNodeColumn(key));

        public int IndexOf(UltraTreeNodeColumn column) => columns.IndexOf(column);
        public bool Exists(string key) => columns.Exists(c => c.Key == key);

        public IEnumerator<UltraTreeNodeColumn> GetEnumerator() => columns.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => columns.GetEnumerator();
    }

    public class UltraTreeColumnSet : SubObjectBase
    {
        private AppearanceBase activeCellAppearance, cellAppearance;

        public UltraTreeColumnSet()
        {
            Columns = new UltraTreeNodeColumnsCollection(this);
        }

        public UltraTreeColumnSet(string key) : this() { Key = key; }

        public string Key { get; set; }
        public UltraTreeNodeColumnsCollection Columns { get; }
        internal UltraTree Tree { get; set; }

        /// <summary>
        /// Neither appearance of a column set is read when painting in this stub; only the column's
        /// CellAppearance and the cell's own Appearance reach the cells. The Infragistics tree
        /// applies these set-level appearances too.
        /// </summary>
        public AppearanceBase ActiveCellAppearance { get => activeCellAppearance ?? (activeCellAppearance = new Appearance()); set => activeCellAppearance = value; }
        public AppearanceBase CellAppearance { get => cellAppearance ?? (cellAppearance = new Appearance()); set => cellAppearance = value; }
        public AllowCellEdit AllowCellEdit { get; set; }
        public LayoutSizing AllowCellSizing { get; set; }
        public LayoutSizing AllowLabelSizing { get; set; }
        public GridBagLayoutAllowSpanSizing AllowLabelSpanSizing { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleColumnHeader { get; set; }
        public ColumnAutoSizeMode ColumnAutoSizeMode { get; set; }
        public Size ColumnHeaderImageSize { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public NodeLayoutLabelPosition LabelPosition { get; set; }
        public DefaultableBoolean ShowSortIndicators { get; set; }
    }

    public class UltraTreeColumnSetsCollection : IEnumerable<UltraTreeColumnSet>
    {
        private readonly List<UltraTreeColumnSet> sets = new List<UltraTreeColumnSet>();
        private readonly UltraTree tree;

        internal UltraTreeColumnSetsCollection(UltraTree tree) { this.tree = tree; }

        public int Count => sets.Count;
        public UltraTreeColumnSet this[int index] => sets[index];
        public UltraTreeColumnSet this[string key] => sets.Find(s => s.Key == key);

        public UltraTreeColumnSet Add(UltraTreeColumnSet set)
        {
            set.Tree = tree;
            sets.Add(set);
            return set;
        }

        public UltraTreeColumnSet Add(string key) => Add(new UltraTreeColumnSet(key));
        public bool Exists(string key) => sets.Exists(s => s.Key == key);

        public IEnumerator<UltraTreeColumnSet> GetEnumerator() => sets.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => sets.GetEnumerator();
    }

    public class UltraTreeColumnSettings : SubObjectBase
    {
        private UltraTreeColumnSet rootColumnSet;
        private AppearanceBase columnHeaderAppearance;
        private readonly UltraTree tree;

        internal UltraTreeColumnSettings(UltraTree tree)
        {
            this.tree = tree;
            ColumnSets = new UltraTreeColumnSetsCollection(tree);
        }

        public UltraTreeColumnSetsCollection ColumnSets { get; }

        public UltraTreeColumnSet RootColumnSet
        {
            get => rootColumnSet;
            set
            {
                rootColumnSet = value;
                if (value != null)
                    value.Tree = tree;
                tree.Invalidate();
            }
        }

        public AppearanceBase ColumnHeaderAppearance { get => columnHeaderAppearance ?? (columnHeaderAppearance = new Appearance()); set => columnHeaderAppearance = value; }
        public GridBagLayoutAllowMoving AllowColMoving { get; set; }
        public LayoutSizing AllowLabelSizing { get; set; }
        public DefaultableBoolean AllowSorting { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleColumnHeader { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public NodeLayoutLabelPosition LabelPosition { get; set; }
        public ShowBandNodes ShowBandNodes { get; set; }
        public DefaultableBoolean ShowSortIndicators { get; set; }
    }

    public class UltraTreeNodeCell : SubObjectBase
    {
        private object value;
        private AppearanceBase appearance;

        internal UltraTreeNodeCell(UltraTreeNode node, int index)
        {
            Node = node;
            Index = index;
        }

        public UltraTreeNode Node { get; }
        internal int Index { get; }

        public UltraTreeNodeColumn Column
        {
            get
            {
                var set = Node.EffectiveColumnSet;
                return set != null && Index < set.Columns.Count ? set.Columns[Index] : null;
            }
        }

        public AppearanceBase Appearance
        {
            get
            {
                if (appearance == null)
                {
                    appearance = new Appearance();
                    appearance.SubObjectPropChanged += (s, e) => Node.Control?.Invalidate();
                }
                return appearance;
            }
            set => appearance = value;
        }

        internal bool HasAppearance => appearance != null;
        internal bool HasImage => appearance != null && appearance.Image != null;

        public object Value
        {
            get => value;
            set
            {
                this.value = value;
                if (Index == 0 && Node.EffectiveColumnSet == null && value != null)
                    Node.SetTextSilently(Convert.ToString(value));
                Node.Control?.Invalidate();
            }
        }

        public string Text => Convert.ToString(value);
    }

    public class UltraTreeNodeCellsCollection : IEnumerable<UltraTreeNodeCell>
    {
        private readonly List<UltraTreeNodeCell> cells = new List<UltraTreeNodeCell>();
        private readonly UltraTreeNode node;

        internal UltraTreeNodeCellsCollection(UltraTreeNode node) { this.node = node; }

        public UltraTreeNodeCell this[int index]
        {
            get
            {
                if (index < 0)
                    throw new ArgumentOutOfRangeException(nameof(index));
                while (cells.Count <= index)
                    cells.Add(new UltraTreeNodeCell(node, cells.Count));
                return cells[index];
            }
        }

        public UltraTreeNodeCell this[string key]
        {
            get
            {
                var set = node.EffectiveColumnSet;
                int index = set == null ? -1 : set.Columns.IndexOf(set.Columns[key]);
                return index < 0 ? null : this[index];
            }
        }

        internal int Count => cells.Count;

        public IEnumerator<UltraTreeNodeCell> GetEnumerator() => cells.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => cells.GetEnumerator();
    }

    /// <summary>Images drawn left of a node's text: Images or keys/indices of the tree's ImageList.</summary>
    public class NodeImagesCollection : List<object>
    {
    }

    public class UltraTreeNode : SubObjectBase
    {
        private string text;
        private bool expanded;
        private Override nodeOverride;

        public UltraTreeNode() : this(null, null) { }
        public UltraTreeNode(string key) : this(key, null) { }

        public UltraTreeNode(string key, string text)
        {
            Key = key;
            this.text = text;
            Nodes = new TreeNodesCollection(null, this);
            Cells = new UltraTreeNodeCellsCollection(this);
        }

        public string Key { get; set; }
        public TreeNodesCollection Nodes { get; }
        public UltraTreeNodeCellsCollection Cells { get; }
        public NodeImagesCollection LeftImages { get; } = new NodeImagesCollection();
        public AllowCellEdit AllowCellEdit { get; set; }
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        /// <summary>The data row of a node built by data binding.</summary>
        public object ListObject { get; internal set; }

        public Override Override => nodeOverride ?? (nodeOverride = new Override());
        internal bool HasOverride => nodeOverride != null;

        public string Text
        {
            get => text;
            set
            {
                text = value;
                if (EffectiveColumnSet == null)
                    Cells[0].Value = value;
                Control?.Invalidate();
            }
        }

        internal void SetTextSilently(string value) => text = value;

        public TreeNodesCollection ParentNodesCollection { get; internal set; }
        public UltraTreeNode Parent => ParentNodesCollection?.ParentNode;
        public UltraTree Control => ParentNodesCollection?.Tree ?? Parent?.Control;
        public int Index => ParentNodesCollection == null ? -1 : ParentNodesCollection.IndexOf(this);
        public int Level => Parent == null ? 0 : Parent.Level + 1;
        public bool HasNodes => Nodes.Count > 0;

        public bool Expanded
        {
            get => expanded;
            set
            {
                bool collapsed = expanded && !value;
                expanded = value;
                Control?.OnStructureChanged();
                if (collapsed) Control?.OnAfterCollapse(this);
            }
        }

        public bool Selected
        {
            get => Control != null && Control.SelectedNodes.Contains(this);
            set
            {
                var tree = Control;
                if (tree == null)
                    return;
                if (value)
                    tree.SelectNode(this, tree.SelectionBehavior == SelectionBehavior.ExtendedAcrossCollections);
                else
                    tree.UnselectNode(this);
            }
        }

        /// <summary>The column set laying out this node's cells, or null for a plain text node.</summary>
        internal UltraTreeColumnSet EffectiveColumnSet
        {
            get
            {
                if (nodeOverride?.ColumnSet != null)
                    return nodeOverride.ColumnSet;
                var tree = Control;
                if (tree == null)
                    return null;
                if (tree.Override.ColumnSet != null)
                    return tree.Override.ColumnSet;
                return tree.ViewStyle == ViewStyle.Grid || tree.ViewStyle == ViewStyle.FreeForm ? tree.ColumnSettings.RootColumnSet : null;
            }
        }

        /// <summary>Recomputes the node's size and repaints it.</summary>
        public void RefreshMetrics() => Control?.OnStructureChanged();

        public void ExpandAll()
        {
            expanded = true;
            foreach (var child in Nodes)
                child.ExpandAll();
            Control?.OnStructureChanged();
        }

        public override string ToString() => text ?? Key ?? base.ToString();
    }

    public class TreeNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly List<UltraTreeNode> nodes = new List<UltraTreeNode>();
        private readonly UltraTree tree;

        internal TreeNodesCollection(UltraTree tree, UltraTreeNode parentNode)
        {
            this.tree = tree;
            ParentNode = parentNode;
        }

        internal UltraTree Tree => tree ?? ParentNode?.Control;
        public UltraTreeNode ParentNode { get; }
        public int Count => nodes.Count;
        public UltraTreeNode this[int index] => nodes[index];
        public UltraTreeNode this[string key] => nodes.Find(n => n.Key == key);

        public UltraTreeNode Add() => Add(new UltraTreeNode());
        public UltraTreeNode Add(string key) => Add(new UltraTreeNode(key));
        public UltraTreeNode Add(string key, string text) => Add(new UltraTreeNode(key, text));

        public UltraTreeNode Add(UltraTreeNode node)
        {
            node.ParentNodesCollection?.Remove(node);
            node.ParentNodesCollection = this;
            nodes.Add(node);
            Tree?.OnStructureChanged();
            return node;
        }

        public void AddRange(UltraTreeNode[] newNodes)
        {
            foreach (var node in newNodes)
            {
                node.ParentNodesCollection = this;
                nodes.Add(node);
            }
            Tree?.OnStructureChanged();
        }

        public void Remove(UltraTreeNode node)
        {
            if (nodes.Remove(node))
            {
                var t = Tree;
                t?.OnNodeRemoved(node);
                node.ParentNodesCollection = null;
                t?.OnStructureChanged();
            }
        }

        public void Clear()
        {
            var t = Tree;
            foreach (var n in nodes)
                t?.OnNodeRemoved(n);
            foreach (var n in nodes)
                n.ParentNodesCollection = null;
            nodes.Clear();
            t?.OnStructureChanged();
        }

        public bool Exists(string key) => nodes.Exists(n => n.Key == key);
        public int IndexOf(UltraTreeNode node) => nodes.IndexOf(node);

        public IEnumerator<UltraTreeNode> GetEnumerator() => nodes.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => nodes.GetEnumerator();
    }

    public class SelectedNodesCollection : IEnumerable<UltraTreeNode>
    {
        private readonly List<UltraTreeNode> nodes = new List<UltraTreeNode>();
        private readonly UltraTree tree;

        internal SelectedNodesCollection(UltraTree tree) { this.tree = tree; }
        internal SelectedNodesCollection(IEnumerable<UltraTreeNode> copy) { nodes.AddRange(copy); }

        public int Count => nodes.Count;
        public UltraTreeNode this[int index] => nodes[index];
        public bool Contains(UltraTreeNode node) => nodes.Contains(node);

        public void Clear()
        {
            nodes.Clear();
            tree?.Invalidate();
        }

        internal void Add(UltraTreeNode node) { if (!nodes.Contains(node)) nodes.Add(node); }
        internal void Remove(UltraTreeNode node) => nodes.Remove(node);

        public IEnumerator<UltraTreeNode> GetEnumerator() => nodes.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => nodes.GetEnumerator();
    }

    /// <summary>The tree control: painted rows of nodes with indentation, expansion glyphs, images and cells.</summary>
    public class UltraTree : ScrollableControl, ISupportInitialize
    {
        private readonly AppearanceHolder appearance;
        private readonly List<UltraTreeNode> rows = new List<UltraTreeNode>();
        private UltraTreeNode activeNode;
        private int updateCount;
        private object dataSource;
        private TextBox editor;
        private UltraTreeNodeCell editCell;
        private object editOriginal;
        private bool ending;

        public UltraTree()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable | ControlStyles.UserPaint, true);
            appearance = new AppearanceHolder(this);
            Nodes = new TreeNodesCollection(this, null);
            SelectedNodes = new SelectedNodesCollection(this);
            ColumnSettings = new UltraTreeColumnSettings(this);
            Override = new Override();
            BackColor = SystemColors.Window;
            AutoScroll = true;
            Size = new Size(150, 150);
        }

        public event AfterNodeSelectEventHandler AfterSelect;
        public event AfterNodeChangedEventHandler AfterCollapse;
        public event AfterCellExitEditModeEventHandler AfterCellExitEditMode;
        public event BeforeCellExitEditModeEventHandler BeforeCellExitEditMode;
        public event CellValueChangedEventHandler CellValueChanged;

        public TreeNodesCollection Nodes { get; }
        public SelectedNodesCollection SelectedNodes { get; }
        public UltraTreeColumnSettings ColumnSettings { get; }
        public Override Override { get; set; }
        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }
        public ImageList ImageList { get; set; }

        public DefaultableBoolean AutoScrollHorizontal { get; set; }
        /// <summary>
        /// BorderStyle, ImageTransparentColor and Scrollable are only stored here. No control
        /// border is drawn, images are drawn as given, and AutoScroll is always on, while the
        /// Infragistics tree honours these settings.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }
        public bool FullRowSelect { get; set; }
        public HideExpansionIndicators HideExpansionIndicators { get; set; }
        public bool HideSelection { get; set; } = true;
        public int ImagePadding { get; set; } = 2;
        public Color ImageTransparentColor { get; set; }
        public DefaultableBoolean IncludeCollapsedDescendantsOnRangeSelection { get; set; }
        public int Indent { get; set; } = 19;
        public Size LeftImagesSize { get; set; } = new Size(16, 16);
        public Color NodeConnectorColor { get; set; } = SystemColors.ControlDark;
        /// <summary>
        /// Any style but None is drawn here as the same dotted horizontal stub to the node, with no
        /// vertical lines between siblings. The Infragistics tree draws the chosen style as
        /// connecting lines.
        /// </summary>
        public NodeConnectorStyle NodeConnectorStyle { get; set; }
        public Scrollbar Scrollable { get; set; }
        public SelectionBehavior SelectionBehavior { get; set; }

        private ViewStyle viewStyle;
        public ViewStyle ViewStyle { get => viewStyle; set { viewStyle = value; OnStructureChanged(); } }

        public UltraTreeNode ActiveNode
        {
            get => activeNode;
            set
            {
                activeNode = value;
                EnsureVisible(value);
                Invalidate();
            }
        }

        public UltraTreeNode TopNode
        {
            get
            {
                int index = RowHeight == 0 ? 0 : -AutoScrollPosition.Y / RowHeight;
                return index >= 0 && index < rows.Count ? rows[index] : null;
            }
            set
            {
                int index = rows.IndexOf(value);
                if (index >= 0)
                    AutoScrollPosition = new Point(-AutoScrollPosition.X, index * RowHeight);
            }
        }

        /// <summary>A DataSet (or DataTable): rows of its top table become root nodes, related rows child nodes.</summary>
        public object DataSource
        {
            get => dataSource;
            set
            {
                dataSource = value;
                BindData();
            }
        }

        public void BeginUpdate() { updateCount++; }

        public void EndUpdate()
        {
            if (updateCount > 0 && --updateCount == 0)
                OnStructureChanged();
        }

        public void ExpandAll()
        {
            foreach (var node in Nodes)
                node.ExpandAll();
        }

        public void BeginInit() { updateCount++; }
        public void EndInit() => EndUpdate();

        internal int RowHeight
        {
            get
            {
                int h = Override.ItemHeight > 0 ? Override.ItemHeight : Math.Max(Font.Height + 4, LeftImagesSize.Height + 2);
                return h + Override.NodeSpacingBefore + Override.NodeSpacingAfter;
            }
        }

        internal IEnumerable<UltraTreeNode> AllNodes(bool visibleOnly)
        {
            if (visibleOnly)
                return new List<UltraTreeNode>(rows);
            var all = new List<UltraTreeNode>();
            void Walk(TreeNodesCollection c)
            {
                foreach (var n in c)
                {
                    all.Add(n);
                    Walk(n.Nodes);
                }
            }
            Walk(Nodes);
            return all;
        }

        internal void OnAfterCollapse(UltraTreeNode node) => AfterCollapse?.Invoke(this, new NodeEventArgs(node));

        internal void OnStructureChanged()
        {
            if (updateCount > 0)
                return;
            rows.Clear();
            void Walk(TreeNodesCollection c)
            {
                foreach (var n in c)
                {
                    if (!n.Visible)
                        continue;
                    rows.Add(n);
                    if (n.Expanded)
                        Walk(n.Nodes);
                }
            }
            Walk(Nodes);
            int width = 0;
            foreach (var n in rows)
                width = Math.Max(width, ContentLeft(n) + NodeWidth(n));
            AutoScrollMinSize = new Size(AutoScrollHorizontal == DefaultableBoolean.False ? 0 : width, rows.Count * RowHeight);
            Invalidate();
        }

        internal void OnNodeRemoved(UltraTreeNode node)
        {
            foreach (var n in new List<UltraTreeNode>(SelectedNodes))
            {
                if (IsSelfOrDescendant(node, n))
                    SelectedNodes.Remove(n);
            }
            if (activeNode != null && IsSelfOrDescendant(node, activeNode))
                activeNode = null;
            if (editCell != null && IsSelfOrDescendant(node, editCell.Node))
                EndEdit(false);
        }

        private static bool IsSelfOrDescendant(UltraTreeNode ancestor, UltraTreeNode node)
        {
            for (var n = node; n != null; n = n.Parent)
                if (n == ancestor)
                    return true;
            return false;
        }

        internal void SelectNode(UltraTreeNode node, bool add)
        {
            if (!add)
                SelectedNodes.Clear();
            SelectedNodes.Add(node);
            activeNode = node;
            for (var p = node.Parent; p != null; p = p.Parent)
            {
                if (!p.Expanded)
                    p.Expanded = true;
            }
            EnsureVisible(node);
            Invalidate();
            AfterSelect?.Invoke(this, new SelectEventArgs(new SelectedNodesCollection(SelectedNodes)));
        }

        internal void UnselectNode(UltraTreeNode node)
        {
            SelectedNodes.Remove(node);
            Invalidate();
        }

        private void EnsureVisible(UltraTreeNode node)
        {
            int index = rows.IndexOf(node);
            if (index < 0)
                return;
            int top = index * RowHeight, scroll = -AutoScrollPosition.Y;
            if (top < scroll)
                AutoScrollPosition = new Point(-AutoScrollPosition.X, top);
            else if (top + RowHeight > scroll + ClientSize.Height)
                AutoScrollPosition = new Point(-AutoScrollPosition.X, top + RowHeight - ClientSize.Height);
        }

        /// <summary>
        /// The rows are copied into nodes once. Later changes to the tables reach the tree only
        /// when DataSource is set again, whereas the Infragistics tree follows changes of its bound
        /// data.
        /// </summary>
        private void BindData()
        {
            BeginUpdate();
            Nodes.Clear();
            DataTable top = null;
            if (dataSource is DataSet ds)
            {
                foreach (DataTable t in ds.Tables)
                {
                    if (t.ParentRelations.Count == 0)
                    {
                        top = t;
                        break;
                    }
                }
            }
            else if (dataSource is DataTable dt)
                top = dt;
            else if (dataSource is DataView dv)
                top = dv.Table;
            if (top != null)
            {
                foreach (DataRow row in top.Rows)
                {
                    if (row.RowState != DataRowState.Deleted)
                        Nodes.Add(NodeFromRow(row));
                }
            }
            EndUpdate();
        }

        /// <summary>
        /// A node made from a row gets only a text (the first non-null string column, else column
        /// 0) and no column set. The Infragistics tree builds column sets from the bound columns
        /// and shows them as cells.
        /// </summary>
        private UltraTreeNode NodeFromRow(DataRow row)
        {
            var table = row.Table;
            string text = null;
            foreach (DataColumn c in table.Columns)
            {
                if (c.DataType == typeof(string) && !(row[c] is DBNull))
                {
                    text = (string)row[c];
                    break;
                }
            }
            var node = new UltraTreeNode(null, text ?? Convert.ToString(row[0])) { ListObject = row };
            node.Tag = row;
            foreach (DataRelation rel in table.ChildRelations)
            {
                foreach (var child in row.GetChildRows(rel))
                    node.Nodes.Add(NodeFromRow(child));
            }
            return node;
        }

        // ---- layout and painting ----

        private int ContentLeft(UltraTreeNode node)
        {
            int x = 2 + Indent * node.Level + 16;
            if (node.LeftImages.Count > 0)
                x += node.LeftImages.Count * (LeftImagesSize.Width + ImagePadding);
            return x;
        }

        private int NodeWidth(UltraTreeNode node)
        {
            var set = node.EffectiveColumnSet;
            if (set == null)
                return TextRenderer.MeasureText(node.Text ?? string.Empty, Font).Width + 6;
            int w = 0;
            foreach (var c in set.Columns)
                w += ColumnWidth(c);
            return w;
        }

        private static int ColumnWidth(UltraTreeNodeColumn c) => c.LayoutInfo.PreferredCellSize.Width > 0 ? c.LayoutInfo.PreferredCellSize.Width : 100;

        private Rectangle RowBounds(int index)
        {
            return new Rectangle(AutoScrollPosition.X, AutoScrollPosition.Y + index * RowHeight, Math.Max(ClientSize.Width, AutoScrollMinSize.Width), RowHeight);
        }

        /// <summary>Cell rectangles of a node's row (one rectangle for a plain text node).</summary>
        private List<Rectangle> CellBounds(UltraTreeNode node, Rectangle row)
        {
            var result = new List<Rectangle>();
            int x = row.X + ContentLeft(node);
            int top = row.Y + Override.NodeSpacingBefore, h = row.Height - Override.NodeSpacingBefore - Override.NodeSpacingAfter;
            var set = node.EffectiveColumnSet;
            if (set == null)
            {
                result.Add(new Rectangle(x, top, NodeWidth(node), h));
                return result;
            }
            foreach (var c in set.Columns)
            {
                int w = ColumnWidth(c);
                result.Add(new Rectangle(x, top, w, h));
                x += w;
            }
            return result;
        }

        private Image ResolveImage(object image)
        {
            if (image is Image img)
                return img;
            if (ImageList != null && image is int i && i >= 0 && i < ImageList.Images.Count)
                return ImageList.Images[i];
            if (ImageList != null && image is string k && ImageList.Images.ContainsKey(k))
                return ImageList.Images[k];
            return null;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var g = e.Graphics;
            Appearance.PaintBackground(g, ClientRectangle);
            int rh = RowHeight;
            if (rh <= 0)
                return;
            int first = Math.Max(0, -AutoScrollPosition.Y / rh);
            int last = Math.Min(rows.Count - 1, first + ClientSize.Height / rh + 1);
            using (var connector = new Pen(NodeConnectorColor) { DashStyle = System.Drawing.Drawing2D.DashStyle.Dot })
            {
                for (int i = first; i <= last; i++)
                    PaintNode(g, rows[i], RowBounds(i), connector);
            }
        }

        private void PaintNode(Graphics g, UltraTreeNode node, Rectangle row, Pen connector)
        {
            bool selected = SelectedNodes.Contains(node) && (Focused || !HideSelection);
            int glyphX = row.X + 2 + Indent * node.Level;
            int midY = row.Y + row.Height / 2;
            if (NodeConnectorStyle != NodeConnectorStyle.None && node.Level > 0)
                g.DrawLine(connector, glyphX - Indent + 8, midY, glyphX + 4, midY);

            bool showIndicator = HideExpansionIndicators != HideExpansionIndicators.Always && node.HasNodes;
            if (showIndicator)
            {
                var box = new Rectangle(glyphX + 4, midY - 4, 8, 8);
                g.FillRectangle(SystemBrushes.Window, box);
                g.DrawRectangle(SystemPens.ControlDark, box);
                g.DrawLine(SystemPens.ControlText, box.X + 2, midY, box.Right - 2, midY);
                if (!node.Expanded)
                    g.DrawLine(SystemPens.ControlText, box.X + 4, box.Y + 2, box.X + 4, box.Bottom - 2);
            }

            int x = glyphX + 16;
            foreach (var imageRef in node.LeftImages)
            {
                var img = ResolveImage(imageRef);
                if (img != null)
                    g.DrawImage(img, new Rectangle(x, midY - LeftImagesSize.Height / 2, LeftImagesSize.Width, LeftImagesSize.Height));
                x += LeftImagesSize.Width + ImagePadding;
            }

            var cells = CellBounds(node, row);
            var set = node.EffectiveColumnSet;
            if (selected)
            {
                var sel = FullRowSelect ? new Rectangle(cells[0].X, cells[0].Y, row.Right - cells[0].X, cells[0].Height)
                    : Rectangle.FromLTRB(cells[0].X, cells[0].Y, cells[cells.Count - 1].Right, cells[0].Bottom);
                Color selBack = Override.HasSelectedNodeAppearance && !Override.SelectedNodeAppearance.BackColor.IsEmpty ? Override.SelectedNodeAppearance.BackColor : SystemColors.Highlight;
                using (var b = new SolidBrush(selBack))
                    g.FillRectangle(b, sel);
            }
            Color defaultFore = selected ? (Override.HasSelectedNodeAppearance && !Override.SelectedNodeAppearance.ForeColor.IsEmpty ? Override.SelectedNodeAppearance.ForeColor : SystemColors.HighlightText)
                : (Override.HasNodeAppearance && !Override.NodeAppearance.ForeColor.IsEmpty ? Override.NodeAppearance.ForeColor : ForeColor);

            if (set == null)
            {
                TextRenderer.DrawText(g, node.Text ?? string.Empty, Font, cells[0], node.Enabled ? defaultFore : SystemColors.GrayText,
                    TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.SingleLine);
                if (node == activeNode && Focused)
                    ControlPaint.DrawFocusRectangle(g, cells[0]);
                return;
            }
            for (int c = 0; c < cells.Count; c++)
            {
                var r = cells[c];
                var column = set.Columns[c];
                var cell = node.Cells[c];
                Color fore = defaultFore, border = Color.Empty;
                if (column.HasCellAppearance)
                {
                    column.CellAppearance.PaintBackground(g, r);
                    if (!selected && !column.CellAppearance.ForeColor.IsEmpty) fore = column.CellAppearance.ForeColor;
                    border = column.CellAppearance.BorderColor;
                }
                int tx = r.X + 2;
                if (cell.HasAppearance)
                {
                    if (!selected) cell.Appearance.PaintBackground(g, r);
                    if (!selected && !cell.Appearance.ForeColor.IsEmpty) fore = cell.Appearance.ForeColor;
                    var img = ResolveImage(cell.Appearance.Image);
                    if (img != null)
                    {
                        g.DrawImage(img, new Rectangle(tx, r.Y + (r.Height - 16) / 2, 16, 16));
                        tx += 18;
                    }
                }
                var textRect = new Rectangle(tx, r.Y, Math.Max(0, r.Right - tx - 2), r.Height);
                // Only Right is told apart here, so Center and every other alignment draw
                // left-aligned; the Infragistics tree centres text for Center.
                var align = cell.HasAppearance && cell.Appearance.TextHAlign == HAlign.Right || column.HasCellAppearance && column.CellAppearance.TextHAlign == HAlign.Right
                    ? TextFormatFlags.Right : TextFormatFlags.Left;
                TextRenderer.DrawText(g, cell.Text, Font, textRect, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | align);
                if (!border.IsEmpty || set.BorderStyleCell == UIElementBorderStyle.Solid)
                {
                    using (var p = new Pen(border.IsEmpty ? SystemColors.ControlDark : border))
                        g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1);
                }
            }
        }

        // ---- mouse, keyboard, editing ----

        private int RowAt(Point p)
        {
            int index = (p.Y - AutoScrollPosition.Y) / Math.Max(1, RowHeight);
            return p.Y - AutoScrollPosition.Y >= 0 && index < rows.Count ? index : -1;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            if (editor != null)
                EndEdit(true);
            int index = RowAt(e.Location);
            if (index < 0)
                return;
            var node = rows[index];
            var row = RowBounds(index);
            int glyphX = row.X + 2 + Indent * node.Level;
            if (node.HasNodes && e.X >= glyphX && e.X < glyphX + 16)
            {
                node.Expanded = !node.Expanded;
                return;
            }
            if (e.Button != MouseButtons.Left && SelectedNodes.Contains(node))
                return;
            bool wasSelected = SelectedNodes.Contains(node) && SelectedNodes.Count == 1;
            bool add = SelectionBehavior == SelectionBehavior.ExtendedAcrossCollections && (ModifierKeys & Keys.Control) != 0;
            if (!wasSelected || add)
                SelectNode(node, add);
            var cells = CellBounds(node, row);
            for (int c = 0; c < cells.Count; c++)
            {
                if (cells[c].Contains(e.Location) && CanEdit(node, c))
                {
                    BeginEdit(node.Cells[c], cells[c]);
                    break;
                }
            }
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            int index = RowAt(e.Location);
            if (index >= 0 && rows[index].HasNodes && editor == null)
                rows[index].Expanded = !rows[index].Expanded;
        }

        private bool CanEdit(UltraTreeNode node, int cellIndex)
        {
            var set = node.EffectiveColumnSet;
            if (set == null)
                return node.Override.LabelEdit == DefaultableBoolean.True || Override.LabelEdit == DefaultableBoolean.True;
            var action = node.HasOverride && node.Override.CellClickAction != CellClickAction.Default ? node.Override.CellClickAction : Override.CellClickAction;
            if (action != CellClickAction.EditCell && action != CellClickAction.EditCellSelectText)
                return false;
            var allow = set.Columns[cellIndex].AllowCellEdit;
            if (allow == AllowCellEdit.Default) allow = node.AllowCellEdit;
            if (allow == AllowCellEdit.Default) allow = set.AllowCellEdit;
            return allow == AllowCellEdit.Full;
        }

        private void BeginEdit(UltraTreeNodeCell cell, Rectangle bounds)
        {
            editCell = cell;
            editOriginal = cell.Value;
            editor = new TextBox { Bounds = bounds, Text = cell.Text, Font = Font, BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle };
            var column = cell.Column;
            if (column != null && column.MaxLength > 0)
                editor.MaxLength = column.MaxLength;
            editor.TextChanged += (s, e) => CellValueChanged?.Invoke(this, new CellValueChangedEventArgs(editCell, editor.Text));
            editor.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) { EndEdit(true); e.Handled = true; }
                else if (e.KeyCode == Keys.Escape) { EndEdit(false); e.Handled = true; }
            };
            editor.LostFocus += (s, e) => EndEdit(true);
            Controls.Add(editor);
            editor.Focus();
            editor.SelectAll();
        }

        private void EndEdit(bool apply)
        {
            if (editor == null || ending)
                return;
            ending = true;
            try
            {
                var cell = editCell;
                string text = editor.Text;
                var before = new BeforeCellExitEditModeEventArgs(cell) { ApplyChanges = apply };
                BeforeCellExitEditMode?.Invoke(this, before);
                if (before.Cancel)
                    return;
                Controls.Remove(editor);
                editor.Dispose();
                editor = null;
                editCell = null;
                // The typed text is stored as a string whatever the column's DataType, while the
                // Infragistics tree gives the edited value the column's type.
                if (before.ApplyChanges && text != Convert.ToString(editOriginal))
                    cell.Value = text;
                AfterCellExitEditMode?.Invoke(this, new AfterCellExitEditModeEventArgs(cell));
                Focus();
            }
            finally
            {
                ending = false;
            }
        }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Home: case Keys.End:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            int index = rows.IndexOf(activeNode);
            switch (e.KeyCode)
            {
                case Keys.Up: index = Math.Max(0, index - 1); break;
                case Keys.Down: index = Math.Min(rows.Count - 1, index + 1); break;
                case Keys.Home: index = 0; break;
                case Keys.End: index = rows.Count - 1; break;
                case Keys.Right:
                    if (activeNode != null && activeNode.HasNodes && !activeNode.Expanded) activeNode.Expanded = true;
                    return;
                case Keys.Left:
                    if (activeNode != null && activeNode.Expanded) activeNode.Expanded = false;
                    else if (activeNode?.Parent != null) SelectNode(activeNode.Parent, false);
                    return;
                default:
                    return;
            }
            if (index >= 0 && index < rows.Count && rows[index] != activeNode)
                SelectNode(rows[index], false);
            e.Handled = true;
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
        protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }
    }
}
