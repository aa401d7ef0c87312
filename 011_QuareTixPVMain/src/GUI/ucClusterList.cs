/*
 * Shows a list of cluster groups ten at a time, drawing each group as a clickable panel with a
 * header row and one wiring view per cluster. Setting ClusterList draws the current page through
 * DrawConfigs and rebuilds the page links through UpdateNumbers. The back, forward and page-number
 * links move _pageIndex and repeat both steps. Clicks, arrow keys and each redraw set _aktIndex,
 * which SelItem reads, and a double-click calls CloseDialog.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Properties;

#endregion

namespace QuareTix.PV.Main.GUI
{
    public class ucClusterList : UserControl
    {
        /// <summary>
        /// Number of groups per page, and also the number of page links shown at once.
        /// </summary>
        private const int AnzahlPerPage = 10;
        /// <summary>
        /// _aktIndex is the selected group's position in the whole list, not within the page;
        /// _pageIndex is the position of the first group on the current page, always a multiple of
        /// AnzahlPerPage after paging.
        /// </summary>
        private int _aktIndex, _pageIndex;

        private List<List<Cluster.Cluster>> _clusterList;

        private IContainer components = null;
        private TableLayoutPanel tableLayoutPanel;
        private Panel pHeader;
        private Infragistics.Win.Misc.UltraGroupBox ugbHeaderLeft;
        private Label lHeaderCaption1;
        private Label lHeaderCaption2;
        private Label lHeaderCaption3;
        private Infragistics.Win.Misc.UltraGroupBox ugbHeaderRight;
        private Label lValuesCaption1;
        private Label lBatPowerValue;
        private Label lBatPower;
        private Label lValuesCaption2;
        private Label lValuesCaption3;
        private Panel pMainPanel;
        private Label lVIHeader;
        private Panel pnlButtons;
        private Label labelConfigPage;
        private Infragistics.Win.Misc.UltraButton lAheadBigger;
        private Infragistics.Win.Misc.UltraButton lAheadSmaller;
        private PictureBox picB;
        private ToolTip toolTip;

        public ucClusterList()
        {
            _aktIndex = 0;
            _pageIndex = 0;

            InitializeComponent();

            GuiConfig.Instance.ConfigureControls(this);

            // The paging bar stays hidden until UpdateNumbers first runs, which happens when
            // ClusterList is set.
            pnlButtons.Visible = false;
        }

        /// <summary>
        /// The selected group. It can be read only after ClusterList has been set to a list that is
        /// not empty.
        /// </summary>
        public List<Cluster.Cluster> SelItem
        {
            get { return _clusterList[_aktIndex]; }
        }

        public Action CloseDialog { get; set; }

        /// <summary>
        /// Replaces the whole list with a single message label. lVIHeader survives ClearMainPanel,
        /// so it can be added back here.
        /// </summary>
        public new string Text
        {
            set
            {
                ClearMainPanel();
                pMainPanel.Controls.Add(lVIHeader);
                lVIHeader.Text = value;
                lVIHeader.Visible = true;
            }
        }

        /// <summary>
        /// Shows or hides the battery caption and its value together.
        /// </summary>
        public bool BatteryVisible
        {
            set
            {
                lBatPower.Visible = value;
                lBatPowerValue.Visible = value;
            }
        }

        public List<List<Cluster.Cluster>> ClusterList
        {
            set
            {
                _clusterList = value;
                // Hides the message label that the Text setter may have shown before the groups
                // are drawn.
                lVIHeader.Visible = false;
                // A new list is drawn from the current page start, which goes back to the first page
                // only when the new list ends before it.
                if (_pageIndex >= _clusterList.Count) _pageIndex = 0;
                DrawConfigs(_clusterList, _pageIndex);
                UpdateNumbers();
            }
        }

        /// <summary>
        /// DrawConfigs sets this and DoubleClickEvent to this control's own handlers, then passes
        /// them to each entry and its child views.
        /// </summary>
        public EventHandler ClickEvent { get; set; }

        public EventHandler DoubleClickEvent { get; set; }

        /// <summary>
        /// Redraws pMainPanel with the page that starts at index a. Layout is suspended while
        /// entries are added, and the cursor shows a wait state in the meantime.
        /// </summary>
        private void DrawConfigs(List<List<Cluster.Cluster>> ClusterList, int a)
        {
            Cursor = Cursors.WaitCursor;
            ClearMainPanel();
            pMainPanel.SuspendLayout();

            int actTop = 5;

            // A full page is taken when ten groups remain. Otherwise it takes the rest of the
            // list: count 25 with page start 20 gives groups 20 to 24.
            var visibileItemList = a + AnzahlPerPage <= _clusterList.Count
                ? ClusterList.GetRange(a, AnzahlPerPage)
                : ClusterList.GetRange(_pageIndex, ClusterList.Count - _pageIndex);

            foreach (List<Cluster.Cluster> conf in visibileItemList)
            {
                var plentry = new Panel();
                plentry.Name = "PanelClusterSel";
                ClickEvent = ClusterConfig_Click;
                DoubleClickEvent = ClusterConfig_DoubleClick;
                plentry.Click += ClickEvent;
                plentry.DoubleClick += DoubleClickEvent;
                plentry.Width = pMainPanel.Width - 20;
                // The Tag holds the group's position in the whole list. The click handler and
                // ChangeBackColor compare against it.
                plentry.Tag = ClusterList.IndexOf(conf);
                // The header row goes under the list's right-hand captions.
                var config = new BidiInvHeaderBox(conf, lValuesCaption1, lValuesCaption2, lValuesCaption3, lBatPower)
                {
                    Left = ugbHeaderRight.Left,
                    ClickEvent = ClickEvent,
                    DoubleClickEvent = DoubleClickEvent
                };
                plentry.Controls.Add(config);
                // The entry first gets the header's height. DrawVerschaltung then adds 6 plus each
                // wiring view's height, and 4 more is added below.
                plentry.Height = config.Height;

                foreach (Cluster.Cluster cluster in conf)
                {
                    DrawVerschaltung(cluster, plentry);
                }

                plentry.Height = plentry.Height + 4;

                // The main panel grows by one entry's height each time the next entry would pass
                // its bottom edge.
                if (actTop + plentry.Height > pMainPanel.Height)
                    pMainPanel.Height = pMainPanel.Height + plentry.Height;

                plentry.Top = actTop;
                // Leaves a gap of 26 pixels between entries.
                actTop = actTop + plentry.Height + 26;
                pMainPanel.Controls.Add(plentry);
            }

            // The first group of the page is selected after each redraw, so paging moves the
            // selection to the page start.
            ChangeBackColor(a);
            pMainPanel.ResumeLayout(true);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Disposes every removed control except lVIHeader, which is kept for the Text setter.
        /// </summary>
        private void ClearMainPanel()
        {
            var removed = pMainPanel.Controls.Cast<Control>().Where(c => c != lVIHeader).ToList();
            pMainPanel.Controls.Clear();
            foreach (Control c in removed) c.Dispose();
        }

        /// <summary>
        /// Places a wiring view 6 pixels below the panel's current bottom, then grows the panel to
        /// contain it.
        /// </summary>
        public void DrawVerschaltung(Cluster.Cluster WRList, Panel pa)
        {
            var wiringConfiguration = new BidiInvClusterWiring(WRList)
            {
                VSClickEvent = ClickEvent,
                DoubleClickEvent = DoubleClickEvent,
                Top = pa.Height + 6
            };
            pa.Height = pa.Height + 6 + wiringConfiguration.Height;
            pa.Controls.Add(wiringConfiguration);
        }

        /// <summary>
        /// The click may come from a nested header or wiring control. The loop climbs to the
        /// enclosing entry panel to read its index.
        /// </summary>
        private void ClusterConfig_Click(object a, EventArgs b)
        {
            var c = (Control) a;
            while (c.Name != "PanelClusterSel") c = c.Parent;
            ChangeBackColor(Convert.ToInt32(c.Tag));
        }

        /// <summary>
        /// A double-click on any entry only asks the host to close, and the host reads SelItem.
        /// </summary>
        private void ClusterConfig_DoubleClick(object a, EventArgs b)
        {
            if (CloseDialog != null) CloseDialog();
        }

        /// <summary>
        /// Marks the entry whose Tag equals a and scrolls it into view. All other entry panels get
        /// the plain background, and the Label lVIHeader is skipped because it is not a Panel.
        /// </summary>
        private void ChangeBackColor(int a)
        {
            _aktIndex = a;
            foreach (Control control in pMainPanel.Controls)
            {
                if (control is Panel)
                {
                    if (Convert.ToInt32(control.Tag) == _aktIndex)
                    {
                        var statusColor = ProgramConfiguration.ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;

                        // A white status colour would not show against the list, so light grey is
                        // used in its place.
                        control.BackColor = statusColor.ToArgb() == Color.White.ToArgb() ? 
                            Color.FromArgb(242, 242, 242) : statusColor;
                        
                        pMainPanel.ScrollControlIntoView(control);
                        pMainPanel.Focus();
                    }
                    else
                    {
                        control.BackColor = ProgramConfiguration.ColorsPV.Instance.BackGround;
                    }
                }
            }
        }

        /// <summary>
        /// Goes one page back, stopping at the first page.
        /// </summary>
        private void lAheadBigger_Click(object a, EventArgs b)
        {
            _pageIndex -= AnzahlPerPage;
            if (_pageIndex < 0) _pageIndex = 0;
            DrawConfigs(_clusterList, _pageIndex);
            UpdateNumbers();
        }

        /// <summary>
        /// Goes one page forward only if the next page start is still inside the list. On the last
        /// page it just redraws.
        /// </summary>
        private void lAheadSmaller_Click(object a, EventArgs b)
        {
            if (_pageIndex + AnzahlPerPage < _clusterList.Count) _pageIndex += AnzahlPerPage;
            DrawConfigs(_clusterList, _pageIndex);
            UpdateNumbers();
        }

        private void lbValue_Click(object a, LinkLabelLinkClickedEventArgs b)
        {
            var ll = (LinkLabel) a;
            // A link labelled 3 gives a page start of 20.
            _pageIndex = (Convert.ToInt32(ll.Text) - 1)*AnzahlPerPage;
            DrawConfigs(_clusterList, _pageIndex);
            UpdateNumbers();
        }

        /// <summary>
        /// Rebuilds the range caption and up to ten page links. It depends on _pageIndex and
        /// _clusterList already being set.
        /// </summary>
        public void UpdateNumbers()
        {
            ClearNumbers();
            var anz = _clusterList.Count;
            var activePage = _pageIndex + 1;
            // The 1-based number of the last group shown. With 25 groups and page start 20 it
            // gives 21-25.
            var fromPageIndex = Math.Min(_pageIndex + AnzahlPerPage, anz);
            var anzahl = string.Format(Resources.RS_KonfigAnzahl, anz);
            // The last three characters of the formatted total are cut off before it goes into the
            // caption.
            anzahl = anzahl.Remove(anzahl.Length - 3);
            labelConfigPage.Text = Resources.RS_Konfiguration + " " + activePage + "-" + fromPageIndex +
                                   " " + Resources.RS_Von + " " + anzahl;
            int pos = 0;
            // Picks which block of ten page links to show. Page start 100 gives activePage 101,
            // then 10, then 1, so links 11 to 20 appear. Page start 20 gives 0, so links 1 to 10
            // appear.
            int von = Convert.ToInt32(Math.Floor(Math.Ceiling((activePage-1)*1.0/10.0) / 10.0));
            // Total page count. With 235 groups it is 24, so the last block shows links 21 to 24.
            var anzZehner = Convert.ToInt32(Math.Ceiling((anz)*1.0/10.0));

            for (int i = 1 + von * AnzahlPerPage; i <= Math.Min(AnzahlPerPage + von * AnzahlPerPage, anzZehner); i++)
            {
                var ll = new LinkLabel
                         {
                             Text = i.ToString(),
                             Font = new Font(GuiConfig.Instance.AlsavexFont.Name, 9),
                             VisitedLinkColor = ProgramConfiguration.ColorsPV.Instance.HeadersAndDiagram
                         };

                // Marks the current page's link in red. activePage 21 gives (21+9)/10 = 3.
                if (((activePage + AnzahlPerPage - 1) / AnzahlPerPage).ToString() == ll.Text)
                {
                    ll.LinkColor = ProgramConfiguration.ColorsPV.Instance.RedFont;
                }
                else
                {
                    ll.LinkColor = ProgramConfiguration.ColorsPV.Instance.HeadersAndDiagram;
                }
                ll.Left = 40 + 24 * pos;
                ll.Top = AnzahlPerPage;
                ll.Width = 26;
                ll.LinkClicked += lbValue_Click;
                ll.Visible = anz != 0;
                pnlButtons.Controls.Add(ll);
                pos += 1;
            }


            // The forward button sits just after the last page link.
            lAheadSmaller.Left = 44 + 24 * pos;
            lAheadBigger.Enabled = activePage != 1;
            // Forward is disabled once the last group is shown. With an empty list the whole bar
            // except its panel is hidden.
            lAheadSmaller.Enabled = fromPageIndex != anz;
            lAheadBigger.Visible = anz != 0;
            lAheadSmaller.Visible = anz != 0;
            labelConfigPage.Visible = anz != 0;
            pnlButtons.Visible = true;
            pnlButtons.Refresh();
        }

        private void ClearNumbers()
        {
            // Runs backwards so that RemoveAt does not shift controls that are still to be
            // checked.
            for (int i = pnlButtons.Controls.Count - 1; i >= 0; i--)
            {
                if (pnlButtons.Controls[i] is LinkLabel)
                {
                    var link = pnlButtons.Controls[i];
                    pnlButtons.Controls.RemoveAt(i);
                    // Released after the current message, since the clicked link may still be in its event.
                    Action release = () => { link.Font.Dispose(); link.Dispose(); };
                    if (IsHandleCreated) BeginInvoke(release); else release();
                }
            }
        }

        /// <summary>
        /// Arrow keys move the selection one group at a time but never leave the current page. With
        /// 25 groups on the page starting at 20, Down stops at index 24.
        /// </summary>
        public void VerschaltungsAuswahlKeyUp(KeyEventArgs e)
        {
            if (_clusterList == null)
                return;
            if (_clusterList.Count == 0)
                return;
            if (e.KeyCode == Keys.Down)
            {
                if (_aktIndex != Math.Min(_clusterList.Count - 1, _pageIndex + AnzahlPerPage - 1))
                {
                    _aktIndex += 1;
                    ChangeBackColor(_aktIndex);
                }
            }
            if (e.KeyCode == Keys.Up)
            {
                if (_aktIndex != Math.Max(0, _pageIndex))
                {
                    _aktIndex -= 1;
                    ChangeBackColor(_aktIndex);
                }
            }
        }

        /// <summary>
        /// Swaps in the greyed icon while the info picture is disabled.
        /// </summary>
        private void picB_EnabledChanged(object a, EventArgs b)
        {
            picB.Image = picB.Enabled ? Images.meldungen_info : Images.meldungen_infoDisabled;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout from resources: header at row 0, entry list at row 1 and paging bar at
        /// row 2. It also wires the button, picture and tooltip handlers.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            var resources = new ComponentResourceManager(typeof(ucClusterList));
            var appearance1 = new Infragistics.Win.Appearance();
            var appearance2 = new Infragistics.Win.Appearance();
            var appearance3 = new Infragistics.Win.Appearance();
            var appearance4 = new Infragistics.Win.Appearance();
            var appearance5 = new Infragistics.Win.Appearance();
            var appearance6 = new Infragistics.Win.Appearance();
            var appearance7 = new Infragistics.Win.Appearance();
            var appearance8 = new Infragistics.Win.Appearance();
            tableLayoutPanel = new TableLayoutPanel();
            pnlButtons = new Panel();
            labelConfigPage = new Label();
            lAheadBigger = new Infragistics.Win.Misc.UltraButton();
            lAheadSmaller = new Infragistics.Win.Misc.UltraButton();
            pMainPanel = new Panel();
            lVIHeader = new Label();
            pHeader = new Panel();
            ugbHeaderLeft = new Infragistics.Win.Misc.UltraGroupBox();
            lHeaderCaption1 = new Label();
            lHeaderCaption2 = new Label();
            lHeaderCaption3 = new Label();
            ugbHeaderRight = new Infragistics.Win.Misc.UltraGroupBox();
            lValuesCaption1 = new Label();
            lBatPowerValue = new Label();
            lBatPower = new Label();
            lValuesCaption2 = new Label();
            lValuesCaption3 = new Label();
            picB = new PictureBox();
            toolTip = new ToolTip(components);
            tableLayoutPanel.SuspendLayout();
            pnlButtons.SuspendLayout();
            pMainPanel.SuspendLayout();
            pHeader.SuspendLayout();
            ((ISupportInitialize) ugbHeaderLeft).BeginInit();
            ugbHeaderLeft.SuspendLayout();
            ((ISupportInitialize) ugbHeaderRight).BeginInit();
            ugbHeaderRight.SuspendLayout();
            ((ISupportInitialize) picB).BeginInit();
            SuspendLayout();
            // 
            // tableLayoutPanel
            // 
            resources.ApplyResources(tableLayoutPanel, "tableLayoutPanel");
            tableLayoutPanel.Controls.Add(pnlButtons, 0, 2);
            tableLayoutPanel.Controls.Add(pMainPanel, 0, 1);
            tableLayoutPanel.Controls.Add(pHeader, 0, 0);
            tableLayoutPanel.Name = "tableLayoutPanel";
            tableLayoutPanel.TabStop = true;
            // 
            // pnlButtons
            // 
            pnlButtons.BackColor = Color.Transparent;
            pnlButtons.Controls.Add(labelConfigPage);
            pnlButtons.Controls.Add(lAheadBigger);
            pnlButtons.Controls.Add(lAheadSmaller);
            resources.ApplyResources(pnlButtons, "pnlButtons");
            pnlButtons.Name = "pnlButtons";
            // 
            // labelConfigPage
            // 
            resources.ApplyResources(labelConfigPage, "labelConfigPage");
            labelConfigPage.Name = "labelConfigPage";
            // 
            // lAheadBigger
            // 
            appearance1.Image = resources.GetObject("appearance1.Image");
            appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            lAheadBigger.Appearance = appearance1;
            lAheadBigger.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
            lAheadBigger.Cursor = Cursors.Hand;
            appearance2.BorderColor = Color.Transparent;
            appearance2.Image = resources.GetObject("appearance2.Image");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            lAheadBigger.HotTrackAppearance = appearance2;
            resources.ApplyResources(lAheadBigger, "lAheadBigger");
            lAheadBigger.Name = "lAheadBigger";
            appearance3.BorderColor = Color.Transparent;
            appearance3.Image = resources.GetObject("appearance3.Image");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            lAheadBigger.PressedAppearance = appearance3;
            lAheadBigger.ShowFocusRect = false;
            lAheadBigger.ShowOutline = false;
            lAheadBigger.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            lAheadBigger.Click += lAheadBigger_Click;
            // 
            // lAheadSmaller
            // 
            appearance4.BorderColor = Color.FromArgb(224, 224, 224);
            appearance4.Image = resources.GetObject("appearance4.Image");
            appearance4.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData|";
            lAheadSmaller.Appearance = appearance4;
            lAheadSmaller.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Borderless;
            lAheadSmaller.Cursor = Cursors.Hand;
            appearance5.BorderColor = Color.Transparent;
            appearance5.Image = resources.GetObject("appearance5.Image");
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData|";
            lAheadSmaller.HotTrackAppearance = appearance5;
            resources.ApplyResources(lAheadSmaller, "lAheadSmaller");
            lAheadSmaller.Name = "lAheadSmaller";
            appearance6.BorderColor = Color.Transparent;
            appearance6.Image = resources.GetObject("appearance6.Image");
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData|";
            lAheadSmaller.PressedAppearance = appearance6;
            lAheadSmaller.ShowFocusRect = false;
            lAheadSmaller.ShowOutline = false;
            lAheadSmaller.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            lAheadSmaller.Click += lAheadSmaller_Click;
            // 
            // pMainPanel
            // 
            resources.ApplyResources(pMainPanel, "pMainPanel");
            pMainPanel.CausesValidation = false;
            pMainPanel.Controls.Add(lVIHeader);
            pMainPanel.Name = "pMainPanel";
            pMainPanel.TabStop = true;
            // 
            // lVIHeader
            // 
            resources.ApplyResources(lVIHeader, "lVIHeader");
            lVIHeader.Name = "lVIHeader";
            // 
            // pHeader
            // 
            pHeader.Controls.Add(ugbHeaderLeft);
            pHeader.Controls.Add(ugbHeaderRight);
            resources.ApplyResources(pHeader, "pHeader");
            pHeader.Name = "pHeader";
            // 
            // ugbHeaderLeft
            // 
            appearance7.BackColor = Color.Transparent;
            appearance7.BackColor2 = Color.White;
            appearance7.BorderColor = Color.Transparent;
            appearance7.ForeColor = Color.Transparent;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData|";
            ugbHeaderLeft.Appearance = appearance7;
            ugbHeaderLeft.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.None;
            appearance8.BackColor = Color.Transparent;
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "FontData|";
            ugbHeaderLeft.ContentAreaAppearance = appearance8;
            ugbHeaderLeft.Controls.Add(picB);
            ugbHeaderLeft.Controls.Add(lHeaderCaption1);
            ugbHeaderLeft.Controls.Add(lHeaderCaption2);
            ugbHeaderLeft.Controls.Add(lHeaderCaption3);
            ugbHeaderLeft.ForeColor = SystemColors.ControlText;
            resources.ApplyResources(ugbHeaderLeft, "ugbHeaderLeft");
            ugbHeaderLeft.Name = "ugbHeaderLeft";
            // 
            // lHeaderCaption1
            // 
            resources.ApplyResources(lHeaderCaption1, "lHeaderCaption1");
            lHeaderCaption1.Name = "lHeaderCaption1";
            // 
            // lHeaderCaption2
            // 
            resources.ApplyResources(lHeaderCaption2, "lHeaderCaption2");
            lHeaderCaption2.Name = "lHeaderCaption2";
            // 
            // lHeaderCaption3
            // 
            resources.ApplyResources(lHeaderCaption3, "lHeaderCaption3");
            lHeaderCaption3.Name = "lHeaderCaption3";
            // 
            // ugbHeaderRight
            // 
            ugbHeaderRight.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.None;
            ugbHeaderRight.Controls.Add(lValuesCaption1);
            ugbHeaderRight.Controls.Add(lBatPowerValue);
            ugbHeaderRight.Controls.Add(lBatPower);
            ugbHeaderRight.Controls.Add(lValuesCaption2);
            ugbHeaderRight.Controls.Add(lValuesCaption3);
            resources.ApplyResources(ugbHeaderRight, "ugbHeaderRight");
            ugbHeaderRight.Name = "ugbHeaderRight";
            // 
            // lValuesCaption1
            // 
            resources.ApplyResources(lValuesCaption1, "lValuesCaption1");
            lValuesCaption1.Name = "lValuesCaption1";
            // 
            // lBatPowerValue
            // 
            resources.ApplyResources(lBatPowerValue, "lBatPowerValue");
            lBatPowerValue.Name = "lBatPowerValue";
            // 
            // lBatPower
            // 
            resources.ApplyResources(lBatPower, "lBatPower");
            lBatPower.Name = "lBatPower";
            // 
            // lValuesCaption2
            // 
            resources.ApplyResources(lValuesCaption2, "lValuesCaption2");
            lValuesCaption2.Name = "lValuesCaption2";
            // 
            // lValuesCaption3
            // 
            resources.ApplyResources(lValuesCaption3, "lValuesCaption3");
            lValuesCaption3.Name = "lValuesCaption3";
            // 
            // picB
            // 
            picB.Image = Images.meldungen_info;
            resources.ApplyResources(picB, "picB");
            picB.Name = "picB";
            picB.TabStop = false;
            toolTip.SetToolTip(picB, resources.GetString("picB.ToolTip"));
            picB.EnabledChanged += picB_EnabledChanged;
            // 
            // ucClusterList
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(tableLayoutPanel);
            Name = "ucClusterList";
            tableLayoutPanel.ResumeLayout(false);
            pnlButtons.ResumeLayout(false);
            pnlButtons.PerformLayout();
            pMainPanel.ResumeLayout(false);
            pMainPanel.PerformLayout();
            pHeader.ResumeLayout(false);
            ((ISupportInitialize) ugbHeaderLeft).EndInit();
            ugbHeaderLeft.ResumeLayout(false);
            ugbHeaderLeft.PerformLayout();
            ((ISupportInitialize) ugbHeaderRight).EndInit();
            ugbHeaderRight.ResumeLayout(false);
            ugbHeaderRight.PerformLayout();
            ((ISupportInitialize) picB).EndInit();
            ResumeLayout(false);
        }
    }
}
