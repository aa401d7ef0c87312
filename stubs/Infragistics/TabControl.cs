// Replacement written for QuareTix PV: the Infragistics.Win.UltraWinTabControl tab control. A
// WinForms TabControl accepts only TabPage children, while the designers add page controls and
// a shared page to Controls, so this is its own control: a painted tab strip over the page of
// the selected tab. Own code, written from the project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinTabControl
{
    public enum UltraTabControlStyle { Default, Flat, Office2003, PropertyPage, Excel, VisualStudio2005, Office2007Ribbon, StateButtons, Wizard, NotePage }
    public enum ViewStyle { Default, Standard, Office2003, VisualStudio2005, Office2007, Office2010 }

    public class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab previousSelectedTab, UltraTab tab)
        {
            PreviousSelectedTab = previousSelectedTab;
            Tab = tab;
        }

        public UltraTab PreviousSelectedTab { get; }
        public UltraTab Tab { get; }
    }

    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    /// <summary>The page a tab shows.</summary>
    public class UltraTabPageControl : Panel
    {
        public UltraTabPageControl()
        {
            Visible = false;
        }

        public UltraTab Tab { get; internal set; }
    }

    /// <summary>Holds controls shown on every tab; they move onto the page of the selected tab.</summary>
    public class UltraTabSharedControlsPage : UltraTabPageControl
    {
    }

    public class UltraTab : SubObjectBase
    {
        private string text;
        private bool visible = true;
        private UltraTabPageControl tabPage;

        public UltraTab() { }
        public UltraTab(string key) { Key = key; }

        public string Key { get; set; }
        public string Text { get => text; set { text = value; Control?.Invalidate(); } }
        /// <summary>
        /// Only stored in this stub, which never shows a tooltip; the Infragistics tab control
        /// shows this text when the pointer rests on the tab.
        /// </summary>
        public string ToolTipText { get; set; }
        public bool Enabled { get; set; } = true;
        public UltraTabControl Control { get; internal set; }
        public int Index => Control == null ? -1 : Control.Tabs.IndexOf(this);

        public UltraTabPageControl TabPage
        {
            get => tabPage;
            set
            {
                tabPage = value;
                if (value != null)
                    value.Tab = this;
            }
        }

        public bool Visible
        {
            get => visible;
            set
            {
                visible = value;
                Control?.OnTabVisibleChanged(this);
            }
        }

        public bool Selected
        {
            get => Control != null && Control.SelectedTab == this;
            set
            {
                if (value && Control != null)
                    Control.SelectedTab = this;
            }
        }
    }

    public class UltraTabsCollection : IEnumerable<UltraTab>
    {
        private readonly List<UltraTab> tabs = new List<UltraTab>();
        private readonly UltraTabControl owner;

        internal UltraTabsCollection(UltraTabControl owner) { this.owner = owner; }

        public int Count => tabs.Count;
        public UltraTab this[int index] => tabs[index];
        public UltraTab this[string key] => tabs.Find(t => t.Key == key);

        public int IndexOf(UltraTab tab) => tabs.IndexOf(tab);

        public UltraTab Add(string key, string text)
        {
            var tab = new UltraTab(key) { Text = text };
            AddRange(new[] { tab });
            return tab;
        }

        public void AddRange(UltraTab[] newTabs)
        {
            foreach (var tab in newTabs)
            {
                tab.Control = owner;
                tabs.Add(tab);
            }
            owner.OnTabsChanged();
        }

        public IEnumerator<UltraTab> GetEnumerator() => tabs.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => tabs.GetEnumerator();
    }

    /// <summary>A tab strip over the page of the selected tab.</summary>
    public class UltraTabControl : Control, ISupportInitialize
    {
        private UltraTab selectedTab;
        private UltraTabControlStyle style;
        private int initCount;

        public UltraTabControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            Tabs = new UltraTabsCollection(this);
            Size = new Size(200, 100);
        }

        public event SelectedTabChangedEventHandler SelectedTabChanged;

        public UltraTabsCollection Tabs { get; }
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        /// <summary>
        /// TabButtonStyle and ViewStyle are only stored here and never change the painting, while
        /// the Infragistics control draws its tabs by them.
        /// </summary>
        public UIElementButtonStyle TabButtonStyle { get; set; }
        public ViewStyle ViewStyle { get; set; }

        /// <summary>
        /// Of all the styles, this stub acts only on Wizard, which hides the strip. Every other
        /// style paints the same plain tabs, whereas the Infragistics control draws each style in
        /// its own way.
        /// </summary>
        public UltraTabControlStyle Style
        {
            get => style;
            set { style = value; PerformLayout(); Invalidate(); }
        }

        public UltraTab SelectedTab
        {
            get => selectedTab;
            set
            {
                if (value == selectedTab)
                    return;
                var previous = selectedTab;
                selectedTab = value;
                ShowSelectedPage(previous);
                SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(previous, value));
            }
        }

        private bool StripVisible => style != UltraTabControlStyle.Wizard;
        private int StripHeight => StripVisible ? Font.Height + 10 : 0;

        public override Rectangle DisplayRectangle
        {
            get
            {
                var r = ClientRectangle;
                return new Rectangle(r.X + 1, r.Y + StripHeight, Math.Max(0, r.Width - 2), Math.Max(0, r.Height - StripHeight - 1));
            }
        }

        internal void OnTabsChanged()
        {
            if (selectedTab == null && initCount == 0)
                SelectFirstVisible();
            PerformLayout();
            Invalidate();
        }

        internal void OnTabVisibleChanged(UltraTab tab)
        {
            if (!tab.Visible && tab == selectedTab)
                SelectFirstVisible();
            Invalidate();
        }

        private void SelectFirstVisible()
        {
            foreach (var tab in Tabs)
            {
                if (tab.Visible && tab != selectedTab)
                {
                    SelectedTab = tab;
                    return;
                }
            }
            if (selectedTab != null && !selectedTab.Visible)
                SelectedTab = null;
        }

        private void ShowSelectedPage(UltraTab previous)
        {
            var page = selectedTab?.TabPage;
            var previousPage = previous?.TabPage;
            if (SharedControlsPage != null && page != null)
            {
                var from = previousPage != null && previousPage != page ? previousPage : SharedControlsPage;
                foreach (var control in sharedControls)
                {
                    if (control.Parent == from || control.Parent == SharedControlsPage)
                    {
                        control.Parent = page;
                        control.BringToFront();
                    }
                }
            }
            foreach (Control c in Controls)
            {
                if (c is UltraTabPageControl p && !(c is UltraTabSharedControlsPage))
                    p.Visible = p == page;
            }
            if (page != null)
            {
                page.Bounds = DisplayRectangle;
                page.BringToFront();
            }
            Invalidate();
        }

        private readonly List<Control> sharedControls = new List<Control>();

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is UltraTabPageControl page && !(page is UltraTabSharedControlsPage))
            {
                page.Bounds = DisplayRectangle;
                page.Visible = selectedTab != null && selectedTab.TabPage == page;
            }
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            var area = DisplayRectangle;
            foreach (Control c in Controls)
            {
                if (c is UltraTabPageControl)
                    c.Bounds = area;
            }
            if (SharedControlsPage != null)
                SharedControlsPage.Visible = false;
            base.OnLayout(levent);
        }

        private List<(UltraTab tab, Rectangle bounds)> TabBounds(Graphics g)
        {
            var result = new List<(UltraTab, Rectangle)>();
            if (!StripVisible)
                return result;
            int x = 2;
            foreach (var tab in Tabs)
            {
                if (!tab.Visible)
                    continue;
                int w = TextRenderer.MeasureText(g, tab.Text ?? string.Empty, Font).Width + 16;
                result.Add((tab, new Rectangle(x, 2, w, StripHeight - 2)));
                x += w;
            }
            return result;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!StripVisible)
                return;
            var g = e.Graphics;
            using (var border = new Pen(SystemColors.ControlDark))
            {
                g.DrawRectangle(border, 0, StripHeight - 1, Width - 1, Height - StripHeight);
                foreach (var (tab, r) in TabBounds(g))
                {
                    bool selected = tab == selectedTab;
                    var rect = selected ? new Rectangle(r.X, r.Y - 2, r.Width, r.Height + 2) : r;
                    g.FillRectangle(selected ? SystemBrushes.Window : SystemBrushes.Control, rect);
                    g.DrawRectangle(border, rect.X, rect.Y, rect.Width, rect.Height - (selected ? 0 : 1));
                    TextRenderer.DrawText(g, tab.Text ?? string.Empty, Font, rect, tab.Enabled ? ForeColor : SystemColors.GrayText,
                        TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
                }
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            using (var g = CreateGraphics())
            {
                foreach (var (tab, r) in TabBounds(g))
                {
                    if (r.Contains(e.Location) && tab.Enabled)
                    {
                        SelectedTab = tab;
                        Focus();
                        return;
                    }
                }
            }
        }

        protected override bool IsInputKey(Keys keyData) => keyData == Keys.Left || keyData == Keys.Right || base.IsInputKey(keyData);

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode != Keys.Left && e.KeyCode != Keys.Right)
                return;
            var visible = new List<UltraTab>();
            foreach (var t in Tabs)
                if (t.Visible && t.Enabled)
                    visible.Add(t);
            int i = visible.IndexOf(selectedTab) + (e.KeyCode == Keys.Right ? 1 : -1);
            if (i >= 0 && i < visible.Count)
                SelectedTab = visible[i];
        }

        public void BeginInit() { initCount++; }

        public void EndInit()
        {
            if (initCount > 0 && --initCount == 0)
            {
                if (SharedControlsPage != null)
                {
                    sharedControls.Clear();
                    foreach (Control c in SharedControlsPage.Controls)
                        sharedControls.Add(c);
                }
                if (selectedTab == null)
                    SelectFirstVisible();
                else
                    ShowSelectedPage(null);
                PerformLayout();
            }
        }
    }
}
