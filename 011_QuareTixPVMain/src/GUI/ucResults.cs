/*
 * Shows the results of a system simulation as a tree of entries on the left and one detail panel
 * on the right. LoadPage runs InitForm and then ReLoadResults. ReLoadResults blanks the overview
 * and picks an on-grid or off-grid presenter from the model's system data. It stores that
 * presenter's ResultsTree in _resultsList, passes this page to the presenter's ShowResults when a
 * simulation model string exists, and rebuilds the tree. Selecting a tree node maps the node's
 * position back into _resultsList to fill the grid or the large chart. _diagramm is shared by the
 * DiagrammResults setter, the selection handler and the legend resize handler.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using QuareTix.PV.Main.WorkflowManager;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Results;
using QuareTix.Common.Forms;
using QuareTix.Common;

using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinChart;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Data.Series;
using Infragistics.Win;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Control for the results.
    /// </summary>
    public class ucResults : Page, IErgebnisView
    {
        #region fields

        #region list for results groups

        /// <summary>
        /// list of results groups.
        /// </summary>
        private List<ResultsGroup> _resultsList = null;

        #endregion
        #region Diagrams

        /// <summary>
        /// diagram which gets shown
        /// </summary>
        private Diagramm _diagramm;

        #endregion
        #endregion
        #region Methods

        /// <summary>
        /// Constructor of Results.
        /// </summary>
        /// <param name="caption">Result´s caption</param>
        public ucResults(string caption)
            : base(caption)
        {
            // Only builds the designer controls; results are loaded later through LoadPage.
            InitializeComponent();
        }

        #region InitForm

        /// <summary>
        /// Init forms and controls. Set colors to controls.
        /// </summary>
        private void InitForm()
        {
            // The base page's own loading runs from here, because the LoadPage override reaches
            // the base class only through InitForm.
            base.LoadPage();

            #region set colors to Controls
            this.splitContainer.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            this.splitContainer.Panel1.BackColor = ColorsPV.Instance.BackGround;
            this.splitContainer.Panel2.BackColor = ColorsPV.Instance.BackGround;

            this.panelGridBorder.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;

            // Colors are compared by ARGB value because Color.Equals also compares names. On a
            // white background, selected cells get AliceBlue so they stay visible; any other
            // background is reused as the selection color.
            Color selectionColor = ColorsPV.Instance.BackGround.ToArgb().Equals(Color.White.ToArgb()) ? Color.AliceBlue : ColorsPV.Instance.BackGround;
            this.dataGridView1.AlternatingRowsDefaultCellStyle.SelectionBackColor = selectionColor;
            this.dataGridView1.DefaultCellStyle.SelectionBackColor = selectionColor;
            // Cell selection with multi-select lets the copy menu take any set of cells through
            // GetClipboardContent.
            this.dataGridView1.SelectionMode = DataGridViewSelectionMode.CellSelect;
            this.dataGridView1.MultiSelect = true;
            #endregion
        }

        #endregion

        /// <summary>
        /// The diagram for overview.
        /// </summary>
        public Diagramm DiagrammResults
        {
            set
            {
                // Kept so panel33_Resize can lay out the legend again for the same diagram.
                _diagramm = value;
                // Disposing a child removes it from the panel's collection, so the count falls and
                // index 0 always names the next child to dispose.
                while (panelOverviewChart.Controls.Count > 0)
                {
                    panelOverviewChart.Controls[0].Dispose();
                }
                panelOverviewChart.Controls.Clear();
                // On-grid systems get a ChartÜberblick filled by SetDiagramm. Off-grid systems get
                // a ChartÜberblickSMA filled by SetDiagrammÜberblickBars. Only the ChartÜberblick
                // type is emptied by LoadImportantResultsEmpty and resized by
                // ultraTabPageControl5_Resize.
                if (!ModelClass.Instance.SystemData.OffGrid)
                {
                    var vübersicht = new ChartÜberblick();
                    panelOverviewChart.Controls.Add(vübersicht);
                    vübersicht.Dock = DockStyle.Fill;
                    new ChartConfig().SetDiagramm(_diagramm, vübersicht.ultraChart1);
                }
                else
                {
                    var vübersicht = new ChartÜberblickSMA();
                    panelOverviewChart.Controls.Add(vübersicht);
                    vübersicht.Dock = DockStyle.Fill;
                    new ChartConfig().SetDiagrammÜberblickBars(_diagramm, vübersicht.chart1);

                }

            }
        }

        /// <summary>
        /// The labbeles with important values of results overview.
        /// </summary>
        public List<string> Ergebnisse
        {
            set
            {

                // An empty list leaves every label unchanged, and a null list throws. A non-empty
                // list must hold at least 16 entries or the indexing below throws.
                if (!(value.Count > 0))
                {
                    return;
                }
                // The order is fixed: entries 0 to 5 fill the system group, 6 to 11 the energy
                // group and 12 to 15 the environment group.
                lblPAC.Text = value[0];
                lblPDC.Text = value[1];
                lblEacYear.Text = value[2];
                lblErtrag.Text = value[3];
                lblPRatio.Text = value[4];
                lblSystemCosts.Text = value[5];
                lblDirectConsmumption.Text = value[6];
                lblSelfconsumption.Text = value[7];
                lblPowerProducedFromPV.Text = value[8];
                lblPowerProducedby.Text = value[9];
                lblPowerBalanceToGrid.Text = value[10];
                lblPowerBalanceFromGrid.Text = value[11];
                lblPrimaryEnergy.Text = value[12];
                lblCumualativeEnergy.Text = value[13];
                lblCF.Text = value[14];
                lblSPA.Text = value[15];

            }
        }

        /// <summary>
        /// Empty labbels and diagram.
        /// </summary>
        private void LoadImportantResultsEmpty()
        {
            // Only the on-grid overview chart is emptied and hidden. A chart set later through
            // DiagrammResults is a new control and is visible again.
            if (panelOverviewChart.Controls.Count > 0 && panelOverviewChart.Controls[0] is ChartÜberblick)
            {
                ((ChartÜberblick)panelOverviewChart.Controls[0]).EmptyLabels();
                panelOverviewChart.Controls[0].Visible = false;
            }

            // Passing 16 empty strings sets every label text to empty.
            Ergebnisse = Enumerable.Repeat(string.Empty, 16).ToList();
        }

        /// <summary>
        /// Load results after system calculation.
        /// </summary>
        private void ReLoadResults()
        {
            // Blanking first means that values from an earlier load do not remain when no new
            // results are shown, for example when the model string is empty.
            LoadImportantResultsEmpty();

            InfoÖkonPerf.Visible = false;

            ResultsDataPresenter _resultsDataPresenter = null;

            // Both presenters supply ResultsTree and ShowResults, so the rest of the method does
            // not depend on the grid mode.
            if (!ModelClass.Instance.SystemData.OffGrid)
                _resultsDataPresenter = new ResultsOnGridPresenter();
            else
                _resultsDataPresenter = new ResultsOffGridPresenter();

            // Taken before the model string check, so the tree is built from ResultsTree even when
            // ShowResults is skipped.
            _resultsList = _resultsDataPresenter.ResultsTree;

            if (!String.IsNullOrEmpty(ModelClass.Instance.Result.SimulationResults.ModelString))
            {
                _resultsDataPresenter.ShowResults(this);
                if (!ModelClass.Instance.SystemData.WithFinancialAnalysis)
                {
                    // Without financial analysis the system group box is hidden and the other
                    // groups are moved to fill its place.
                    hideFinances();
                }
                else
                {
                    // The page is built once, so an earlier load without financial analysis may have
                    // run hideFinances: the designer's layout is put back.
                    this.ultraGroupBox2.Visible = true;
                    this.tableLayoutPanelGroups.SetCellPosition(this.ultraGroupBox3, new TableLayoutPanelCellPosition(1, 0));
                    this.tableLayoutPanelGroups.SetCellPosition(this.ultraGroupBox4, new TableLayoutPanelCellPosition(0, 1));
                    this.tableLayoutPanelGroups.SetColumnSpan(this.ultraGroupBox4, 2);
                    // Puts lblCF and lblSPA back into columns 3 and 4 of a single row, as the
                    // designer places them.
                    this.tableLayoutPanelEnvironment.SetCellPosition(lblCF, new TableLayoutPanelCellPosition(3, 0));
                    this.tableLayoutPanelEnvironment.SetCellPosition(lblSPA, new TableLayoutPanelCellPosition(4, 0));
                    this.tableLayoutPanelEnvironment.ColumnCount = 5;
                    this.tableLayoutPanelEnvironment.RowCount = 1;
                }
            }

            // The tree is rebuilt on every load, which resets the selection to the overview node.
            ResultsTreeView();
        }

        /// <summary>
        /// Load data of Page.
        /// </summary>
        public override void LoadPage()
        {
            // InitForm must come first, since it runs the base load and sets the grid's selection
            // settings before any table is bound.
            InitForm();
            ReLoadResults();
        }

        #region events

        /// <summary>
        /// Header´s settings for grids.
        /// </summary>
        /// <param name="row">Row header</param>
        private void SetHeader(DataGridViewRow row)
        {
            // Header rows are bold and drawn on a light gray (245, 245, 245) background.
            // CreateDataGrid skips these rows when coloring signs.
            row.DefaultCellStyle.Font = GuiConfig.Instance.BoldFont;
            row.DefaultCellStyle.ForeColor = GuiConfig.Instance.HeadersAndDiagram;
            row.DefaultCellStyle.BackColor = Color.FromArgb(245, 245, 245);
            row.Height = 20;
        }

        /// <summary>
        /// Footer´s settings for grids.
        /// </summary>
        /// <param name="row">Row footer</param>
        private void SetFooter(DataGridViewRow row)
        {
            row.DefaultCellStyle.Font = GuiConfig.Instance.SmallFont;
            row.DefaultCellStyle.ForeColor = Color.FromArgb(102, 102, 102);
            // This sets wrapping on the whole grid's row style, not just this row, so after one
            // footer is styled every row of the grid wraps.
            row.DataGridView.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True;
            row.Height = 60;
        }

        /// <summary>
        /// Builds the tree: root node 0 is the overview, followed by one root node per result
        /// group, with the group's tables and then its diagrams as children. Keys come from a
        /// counter i that rises for each group, table and diagram, and sub-items are keyed "i.j".
        /// For a group with two tables and one diagram, the group gets "1", the tables "2" and "3",
        /// the diagram "4", and the next group "5". The selection handler uses node positions
        /// rather than these keys.
        /// </summary>
        private void ResultsTreeView()
        {
            Ergebnisbaum.Nodes.Clear();
            Ergebnisbaum.Override.SelectionType = SelectType.Default;
            var node = Ergebnisbaum.Nodes.Add("0");
            // Column set "l" is the designer's wider layout: a 150-pixel cell spanning two columns
            // and two rows. All other nodes use set "t".
            node.Override.ColumnSet = Ergebnisbaum.ColumnSettings.ColumnSets["l"];
            node.Cells[0].Appearance.Image = Images.tabelle;
            node.Cells[0].Value = Properties.Resources.RS_Ueberblick;
            // Selection recognises this node because its Tag contains the overview resource
            // string.
            node.Tag = node.Cells[0].Value;
            node.Override.NodeStyle = NodeStyle.Default;
            node.Expanded = false;

            #region results

            int i = 1;
            foreach (var group in _resultsList)
            {
                var groupNode = Ergebnisbaum.Nodes.Add(i.ToString());
                groupNode.Override.ColumnSet = Ergebnisbaum.ColumnSettings.ColumnSets["t"];
                groupNode.Cells[0].Appearance.Image = Images.tabelle;
                groupNode.Cells[0].Value = group.Name;
                // The Tag ends in " : " (space, colon, space), which routes a click on the group
                // to its Grid table.
                groupNode.Tag = group.Name + " : ";
                groupNode.Override.NodeStyle = NodeStyle.Default;
                groupNode.Expanded = true;
                i++;
                #region results as table

                // A group may have no tables or no diagrams. Each table's Tables list and each
                // diagram's Diagrams list is iterated without a check, so they must not be null.
                if (group.Tables != null)
                {
                    foreach (var table in group.Tables)
                    {
                        var tableNode = groupNode.Nodes.Add(i.ToString());
                        tableNode.Tag = table.TableName + " : ";
                        tableNode.Override.ColumnSet = Ergebnisbaum.ColumnSettings.ColumnSets["t"];
                        tableNode.Cells[0].Appearance.Image = Images.tabelle;
                        tableNode.Cells[0].Value = table.TableName;
                        // j restarts for each table, so sub-table keys read "2.0", "2.1" under
                        // table "2".
                        int j = 0;
                        foreach (var subTable in table.Tables)
                        {
                            var subTableNode = tableNode.Nodes.Add(i.ToInvString() + "." + j.ToInvString());
                            subTableNode.Tag = subTable.TableName + " : ";
                            subTableNode.Override.ColumnSet = Ergebnisbaum.ColumnSettings.ColumnSets["t"];
                            subTableNode.Cells[0].Appearance.Image = Images.tabelle;
                            subTableNode.Cells[0].Value = subTable.TableName;
                            j++;
                        }
                        i++;
                    }
                }
                #endregion
                #region results as diagrams

                if (group.Diagramme != null)
                {
                    foreach (var dia in group.Diagramme)
                    {
                        var diaNode = groupNode.Nodes.Add(i.ToString());
                        // Diagram tags end in ": " with no leading space. The handler's Contains("
                        // : ") is therefore false and the diagram branch runs, unless the title
                        // itself contains " : ".
                        diaNode.Tag = dia.Titel + ": ";
                        diaNode.Override.ColumnSet = Ergebnisbaum.ColumnSettings.ColumnSets["t"];
                        diaNode.Cells[0].Appearance.Image = Images.grafik;
                        diaNode.Cells[0].Value = dia.Titel;
                        int j = 0;
                        foreach (var subDia in dia.Diagrams)
                        {
                            var subDiaNode = diaNode.Nodes.Add(i.ToInvString() + "." + j.ToInvString());
                            subDiaNode.Tag = subDia.Titel + ": ";
                            subDiaNode.Override.ColumnSet = Ergebnisbaum.ColumnSettings.ColumnSets["t"];
                            subDiaNode.Cells[0].Appearance.Image = Images.grafik;
                            subDiaNode.Cells[0].Value = subDia.Titel;
                            j++;
                        }
                        i++;
                    }
                }
                #endregion
            }
            #endregion

            #region resize Column

            // Selecting the overview node makes the AfterSelect handler show the overview panel
            // after each rebuild.
            Ergebnisbaum.Nodes[0].Selected = true;
            GuiConfig.SizeUltraTree(Ergebnisbaum);

            #endregion
        }

        /// <summary>
        /// Create data grid.
        /// </summary>
        /// <param name="table">Results to show</param>
        private void CreateDataGrid(ResultsGroup.ResultsTable table)
        {
            // Binding the table creates the grid's columns and rows. Every index used below refers
            // to that bound layout.
            dataGridView1.DataSource = table;

            // With weights present, every column fills the width in proportion to its weight.
            // Weights {200, 100} on two columns give the first column two thirds. Columns past the
            // end of the list keep the default weight of 100, and a list longer than the column
            // count throws.
            if (table.FillWeights.Count != 0)
            {
                // just columns wich get filled weighted
                foreach (DataGridViewColumn column in dataGridView1.Columns)
                {
                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

                int g = 0;
                foreach (int fill in table.FillWeights)
                {
                    dataGridView1.Columns[g].FillWeight = fill;

                    g++;
                }
            }
            else
            {
                // all columns gets fitted
                foreach (DataGridViewColumn column in dataGridView1.Columns)
                {
                    column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                }
            }

            // Headers and Footer hold row indices and NumericColumns holds column indices; each
            // must exist in the bound table.
            foreach (int jIndex in table.Headers)
            {
                SetHeader(dataGridView1.Rows[jIndex]);
            }

            foreach (int jIndex in table.Footer)
            {
                SetFooter(dataGridView1.Rows[jIndex]);
            }

            foreach (int jIndex in table.NumericColumns)
            {
                dataGridView1.Columns[jIndex].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
            }

            // Header rows and column 0 are skipped. Each remaining cell's text goes to
            // GetPositiveNegative: -1 turns it red, 1 green, and any other result dark gray.
            for (int i = 0; i < dataGridView1.Rows.Count; i++)
            {
                if (table.Headers.Contains(i))
                    continue;
                for (int j = 1; j < dataGridView1.Rows[i].Cells.Count; j++)
                {
                    int iValue = table.GetPositiveNegative(dataGridView1.Rows[i].Cells[j].Value.ToString());
                    if (iValue == -1)
                    {
                        dataGridView1.Rows[i].Cells[j].Style.ForeColor = ColorsPV.Instance.RedFont;
                    }
                    else if (iValue == 1)
                    {
                        dataGridView1.Rows[i].Cells[j].Style.ForeColor = ColorsPV.Instance.GreenFont;
                    }
                    else
                    {
                        dataGridView1.Rows[i].Cells[j].Style.ForeColor = SystemColors.ControlDarkDark;
                    }
                }
            }

            // Caps the panel width by column count: fewer than 4 columns gives 550, 4 or 5 give
            // 700, and 6 or more give 2000. A height of 0 leaves the height unlimited.
            InfoErgebnisse.MaximumSize = new Size(2000, 0);
            if (this.dataGridView1.ColumnCount < 6)
            {
                InfoErgebnisse.MaximumSize = new Size(700, 0);
            }
            if (this.dataGridView1.ColumnCount < 4)
            {
                InfoErgebnisse.MaximumSize = new Size(550, 0);
            }

            //unselect every cell
            this.dataGridView1.ClearSelection();
        }

        /// <summary>
        /// Hide investitions controls.
        /// </summary>
        private void hideFinances()
        {
            // Hides the system group box and moves the energy box to column 0 and the environment
            // box to row 0, column 1. ReLoadResults puts these cells back when financial analysis
            // is on.
            this.ultraGroupBox2.Visible = false;
            this.tableLayoutPanelGroups.SetColumn(this.ultraGroupBox3, 0);
            this.tableLayoutPanelGroups.SetColumnSpan(this.ultraGroupBox4, 1);
            this.tableLayoutPanelGroups.SetColumn(this.ultraGroupBox4, 1);
            this.tableLayoutPanelGroups.SetRow(this.ultraGroupBox4, 0);
            this.tableLayoutPanelGroups.RowCount = 2;

            // Inside the environment group, lblCF and lblSPA drop to row 1 of a two-column grid.
            // The three rows then share the height equally at 33 percent each.
            this.tableLayoutPanelEnvironment.RowCount = 3;
            this.tableLayoutPanelEnvironment.SetRow(lblCF, 1);
            this.tableLayoutPanelEnvironment.SetRow(lblSPA, 1);
            this.tableLayoutPanelEnvironment.SetColumn(lblCF, 0);
            this.tableLayoutPanelEnvironment.SetColumn(lblSPA, 1);
            this.tableLayoutPanelEnvironment.ColumnCount = 2;

            this.tableLayoutPanelEnvironment.RowStyles.Clear();
            this.tableLayoutPanelEnvironment.RowStyles.Add(new RowStyle(SizeType.Percent, 33F));
            this.tableLayoutPanelEnvironment.RowStyles.Add(new RowStyle(SizeType.Percent, 33F));
            this.tableLayoutPanelEnvironment.RowStyles.Add(new RowStyle(SizeType.Percent, 33F));
        }

        /// <summary>
        /// trigger if tree view was selected
        /// </summary>
        private void Ergebnisbaum_AfterNodeSelect(object sender, SelectEventArgs e)
        {
            // Nothing is selected while the tree is being cleared and refilled.
            if (Ergebnisbaum.SelectedNodes.Count == 0)
                return;

            // Both tests use Contains on the Tag. A group, table or diagram name that contains
            // either resource string is routed like the overview or the second case.
            bool bIsÜbersicht = Ergebnisbaum.SelectedNodes[0].Tag.ToString().Contains(Properties.Resources.RS_Ueberblick);
            bool bIretest = Ergebnisbaum.SelectedNodes[0].Tag.ToString().Contains(Properties.Resources.RS_Grafisch);

            // Every panel is hidden first, and each branch below then shows exactly one of them.
            InfoÖkonPerf.Visible = false;
            InfoErgebnisse.Visible = false;
            panelDiagramm.Visible = false;
            InfoBarcodeFwA.Visible = false;
            InfoÜberblick.Visible = false;


            if (!bIsÜbersicht && !bIretest)
            {
                var actNode = Ergebnisbaum.SelectedNodes[0];

                // " : " marks group and table nodes and its absence marks diagram nodes, as set in
                // ResultsTreeView.
                bool blevel0 = actNode.Tag.ToString().Contains(" : ");
                int index = actNode.Index;

                if (blevel0)
                {
                    #region tables
                    InfoErgebnisse.Visible = true;
                    // Root index 0 is the overview, so a group's position in _resultsList is its
                    // index minus 1. The group at root index 2 shows _resultsList[1].Grid.
                    if (actNode.Level == 0)
                    {
                        CreateDataGrid(_resultsList[index - 1].Grid);
                    }
                    else if (actNode.Level == 1)
                    {
                        // Tables are added before diagrams, so a table node's index under its
                        // group equals its position in Tables.
                        int parentIndex = actNode.Parent.Index;
                        CreateDataGrid(_resultsList[parentIndex - 1].Tables[index]);
                    }
                    else if (actNode.Level == 2)
                    {
                        // A sub-table is found from the group's root index, then the table's
                        // index, then its own index.
                        int parentIndex = actNode.Parent.Parent.Index;
                        int parentIndex2 = actNode.Parent.Index;
                        CreateDataGrid(_resultsList[parentIndex - 1].Tables[parentIndex2].Tables[index]);
                    }
                    #endregion
                }
                else
                {
                    #region diagrams
                    Diagramm dia = null;
                    // Diagram nodes follow the table nodes, so Tables.Count is subtracted. In a
                    // group with 3 tables, the diagram at child index 4 is Diagramme[1]. Group
                    // nodes always carry " : ", so level 0 never reaches this branch.
                    if (actNode.Level == 1)
                    {
                        int parentIndex = Ergebnisbaum.SelectedNodes[0].Parent.Index;
                        var result = _resultsList[parentIndex - 1];
                        dia = result.Diagramme[index - result.Tables.Count];

                    }
                    else if (actNode.Level == 2)
                    {
                        int parentIndex = Ergebnisbaum.SelectedNodes[0].Parent.Parent.Index;
                        var result = _resultsList[parentIndex - 1];
                        dia = result.Diagramme[actNode.Parent.Index - result.Tables.Count].Diagrams[index];
                    }
                    // Kept so panel33_Resize lays out the legend for the diagram currently shown.
                    _diagramm = dia;
                    new ChartConfig().SetDiagramm(dia, ergebnisDiagramm);
                    #endregion 
                }
                InfoErgebnisse.Visible = blevel0;
                panelDiagramm.Visible = !blevel0;
            }
            else if (!bIretest)
            {
                // The overview node shows the overview panel with the labels and the overview
                // chart.
                InfoÜberblick.Visible = true;
            }
            else
            {
                // Shown for nodes whose Tag contains RS_Grafisch.
                InfoBarcodeFwA.Visible = true; 

            }
        }

        /// <summary>
        /// when Gitter is resized
        /// </summary>
        private void dataGridView1_Resize(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The menu is attached to ergebnisDiagramm and dataGridView1, and SourceControl says which
        /// one opened it. The chart copies itself. For the grid, only the selected cells are
        /// copied, and the selection is then cleared. Passing true to SetDataObject keeps the data
        /// on the clipboard after the program exits.
        /// </summary>
        private void ContextKopieren_Click(object sender, EventArgs e)
        {
            if (this.contextMenuCopy.SourceControl is UltraChart)
            {
                ((UltraChart)this.contextMenuCopy.SourceControl).CopyToClipboard();
            }
            if (this.contextMenuCopy.SourceControl is DataGridView)
            {
                DataGridView dataGridView = (DataGridView)this.contextMenuCopy.SourceControl;
                // GetClipboardContent returns null when no cell is selected, and nothing is
                // copied.
                DataObject dataObj = dataGridView.GetClipboardContent();
                if (dataObj == null)
                {
                    return;
                }
                Clipboard.SetDataObject(dataObj, true);
                dataGridView.ClearSelection();
            }

            // With no source control, the copy falls back to dataGridView1, but only while it has
            // selected cells.
            if (this.contextMenuCopy.SourceControl == null && this.dataGridView1.SelectedCells.Count > 0)
            {
                DataGridView dataGridView = this.dataGridView1;
                DataObject dataObj = dataGridView.GetClipboardContent();
                if (dataObj == null)
                {
                    return;
                }
                Clipboard.SetDataObject(dataObj, true);
                dataGridView.ClearSelection();
            }
        }

        /// <summary>
        /// Resize overview Chart by different values.
        /// </summary>
        private void ultraTabPageControl5_Resize(object sender, EventArgs e)
        {
            // CanResize comes from the base page, and every resize is ignored while it is false.
            if (!CanResize)
                return;

            if (panelOverviewChart.Controls.Count > 0 && panelOverviewChart.Controls[0] is ChartÜberblick)
            {
                UltraChart chart = ((ChartÜberblick)panelOverviewChart.Controls[0]).ultraChart1;
                int width = tableLayoutPanelOverview.Width;
                // 170 pixels are subtracted from the layout height before testing. An 800 by 400
                // layout gives a height of 230, which is under 280, so the margin shrinks to 3.
                int height = tableLayoutPanelOverview.Height - 170;

                if (width < 600 || height < 280)
                {
                    chart.Margin = new Padding(3);
                }
                else
                    chart.Margin = new Padding(30);
            }
        }

        /// <summary>
        /// trigger if Panel for Diagram is resized
        /// </summary>
        private void panel33_Resize(object sender, EventArgs e)
        {
            if (!CanResize)
                return;

            // Lays out the legend of ergebnisDiagramm again for the stored diagram whenever the
            // diagram panel changes size.
            ChartConfig.SetLegend(ergebnisDiagramm, _diagramm);
        }

        #endregion
        #endregion
        #region Resources
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer's component container, which holds the image lists and the
            // copy menu, and then the base control.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Form   Designer generated code

        /// <summary>
        /// components for page.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// main panel.
        /// </summary>
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        /// <summary>
        /// group box
        /// </summary>
        private Infragistics.Win.Misc.UltraGroupBox groupBoxMain;
        /// <summary>
        /// Panel1 holds the results tree and Panel2 holds the detail panels. Their colors are set
        /// in InitForm.
        /// </summary>
        private System.Windows.Forms.SplitContainer splitContainer;
        /// <summary>
        /// small icon list.
        /// </summary>
        private System.Windows.Forms.ImageList imageListSmall;
        /// <summary>
        /// big icon list.
        /// </summary>
        private System.Windows.Forms.ImageList imageListBig;
        /// <summary>
        /// panel of the grid for results showing
        /// </summary>
        private System.Windows.Forms.Panel InfoErgebnisse;
        /// <summary>
        /// results tree
        /// </summary>
        private Infragistics.Win.UltraWinTree.UltraTree Ergebnisbaum;
        /// <summary>
        /// Holds ergebnisDiagramm and is shown only for diagram nodes. Its Resize event runs
        /// panel33_Resize.
        /// </summary>
        private System.Windows.Forms.Panel panelDiagramm;
        /// <summary>
        /// big results diagram
        /// </summary>
        private UltraChart ergebnisDiagramm;

        /// <summary>
        /// gird for results showing
        /// </summary>
        private DataGridView dataGridView1;
        /// <summary>
        /// Takes the border color in InitForm.
        /// </summary>
        private System.Windows.Forms.Panel panelGridBorder;
        /// <summary>
        /// context menu for diagram´s copy function
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip contextMenuCopy;
        private System.Windows.Forms.ToolStripMenuItem menuItemKopieren;
        /// <summary>
        /// Overview panel, shown when the overview node is selected.
        /// </summary>
        private System.Windows.Forms.Panel InfoÜberblick;
        /// <summary>
        /// Its Resize event runs ultraTabPageControl5_Resize, which adjusts the overview chart
        /// margin.
        /// </summary>
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelOverview;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelGroups;
        /// <summary>
        /// System values group, with lblPAC to lblSystemCosts; hideFinances hides it.
        /// </summary>
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelSystem;
        private System.Windows.Forms.Label lblPDC;
        private System.Windows.Forms.Label lblErtrag;
        private System.Windows.Forms.Label lblSystemCosts;
        private System.Windows.Forms.Label lblPRatio;
        private System.Windows.Forms.Label lblEacYear;
        private System.Windows.Forms.Label lblPAC;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox3;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox4;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelEnergy;
        private System.Windows.Forms.Label lblSelfconsumption;
        private System.Windows.Forms.Label lblPowerProducedby;
        private System.Windows.Forms.Label lblPowerBalanceFromGrid;
        private System.Windows.Forms.Label lblPowerBalanceToGrid;
        private System.Windows.Forms.Label lblPowerProducedFromPV;
        private System.Windows.Forms.Label lblDirectConsmumption;
        /// <summary>
        /// Holds the environment labels and is rearranged by hideFinances and again by
        /// ReLoadResults.
        /// </summary>
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelEnvironment;
        private System.Windows.Forms.Label lblCumualativeEnergy;
        private System.Windows.Forms.Label lblSPA;
        private System.Windows.Forms.Label lblCF;
        private System.Windows.Forms.Label lblPrimaryEnergy;
        /// <summary>
        /// chart
        /// </summary>
        private System.Windows.Forms.Panel panelOverviewChart;
        /// <summary>
        /// Hidden on every load and every selection.
        /// </summary>
        private System.Windows.Forms.Panel InfoÖkonPerf;
        private System.Windows.Forms.PictureBox pictureBoxInfo;
        /// <summary>
        /// Shown only in the selection handler's last case.
        /// </summary>
        private System.Windows.Forms.Panel InfoBarcodeFwA;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucResults));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet1 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn1 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet3 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTree.UltraTreeNodeColumn ultraTreeNodeColumn3 = new Infragistics.Win.UltraWinTree.UltraTreeNodeColumn();
            Infragistics.Win.UltraWinTree.UltraTreeColumnSet ultraTreeColumnSet5 = new Infragistics.Win.UltraWinTree.UltraTreeColumnSet();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode1 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.UltraTreeNode ultraTreeNode9 = new Infragistics.Win.UltraWinTree.UltraTreeNode();
            Infragistics.Win.UltraWinTree.Override _override1 = new Infragistics.Win.UltraWinTree.Override();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement1 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.CompositeLegend compositeLegend1 = new Infragistics.UltraChart.Resources.Appearance.CompositeLegend();
            Infragistics.UltraChart.Resources.Appearance.XYSeries xySeries1 = new Infragistics.UltraChart.Resources.Appearance.XYSeries();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement2 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement3 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement4 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.XYDataPoint xYDataPoint1 = new Infragistics.UltraChart.Resources.Appearance.XYDataPoint();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement5 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.XYDataPoint xYDataPoint2 = new Infragistics.UltraChart.Resources.Appearance.XYDataPoint();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement6 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.XYDataPoint xYDataPoint3 = new Infragistics.UltraChart.Resources.Appearance.XYDataPoint();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement7 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.XYDataPoint xYDataPoint4 = new Infragistics.UltraChart.Resources.Appearance.XYDataPoint();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement8 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.XYDataPoint xYDataPoint5 = new Infragistics.UltraChart.Resources.Appearance.XYDataPoint();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement9 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.XYDataPoint xYDataPoint6 = new Infragistics.UltraChart.Resources.Appearance.XYDataPoint();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement10 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.XYDataPoint xYDataPoint7 = new Infragistics.UltraChart.Resources.Appearance.XYDataPoint();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement11 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.GradientEffect gradientEffect1 = new Infragistics.UltraChart.Resources.Appearance.GradientEffect();
            this.imageListBig = new System.Windows.Forms.ImageList(this.components);
            this.imageListSmall = new System.Windows.Forms.ImageList(this.components);
            this.contextMenuCopy = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuItemKopieren = new System.Windows.Forms.ToolStripMenuItem();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxMain = new Infragistics.Win.Misc.UltraGroupBox();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.Ergebnisbaum = new Infragistics.Win.UltraWinTree.UltraTree();
            this.InfoBarcodeFwA = new System.Windows.Forms.Panel();
            this.InfoÖkonPerf = new System.Windows.Forms.Panel();
            this.pictureBoxInfo = new System.Windows.Forms.PictureBox();
            this.InfoÜberblick = new System.Windows.Forms.Panel();
            this.tableLayoutPanelOverview = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanelGroups = new System.Windows.Forms.TableLayoutPanel();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelSystem = new System.Windows.Forms.TableLayoutPanel();
            this.lblPAC = new System.Windows.Forms.Label();
            this.lblPDC = new System.Windows.Forms.Label();
            this.lblEacYear = new System.Windows.Forms.Label();
            this.lblErtrag = new System.Windows.Forms.Label();
            this.lblPRatio = new System.Windows.Forms.Label();
            this.lblSystemCosts = new System.Windows.Forms.Label();
            this.ultraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelEnergy = new System.Windows.Forms.TableLayoutPanel();
            this.lblDirectConsmumption = new System.Windows.Forms.Label();
            this.lblSelfconsumption = new System.Windows.Forms.Label();
            this.lblPowerProducedFromPV = new System.Windows.Forms.Label();
            this.lblPowerProducedby = new System.Windows.Forms.Label();
            this.lblPowerBalanceToGrid = new System.Windows.Forms.Label();
            this.lblPowerBalanceFromGrid = new System.Windows.Forms.Label();
            this.ultraGroupBox4 = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelEnvironment = new System.Windows.Forms.TableLayoutPanel();
            this.lblPrimaryEnergy = new System.Windows.Forms.Label();
            this.lblCumualativeEnergy = new System.Windows.Forms.Label();
            this.lblCF = new System.Windows.Forms.Label();
            this.lblSPA = new System.Windows.Forms.Label();
            this.panelOverviewChart = new System.Windows.Forms.Panel();
            this.panelDiagramm = new System.Windows.Forms.Panel();
            this.ergebnisDiagramm = new Infragistics.Win.UltraWinChart.UltraChart();
            this.InfoErgebnisse = new System.Windows.Forms.Panel();
            this.panelGridBorder = new System.Windows.Forms.Panel();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.contextMenuCopy.SuspendLayout();
            this.tableLayoutPanelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxMain)).BeginInit();
            this.groupBoxMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Ergebnisbaum)).BeginInit();
            this.InfoÖkonPerf.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo)).BeginInit();
            this.InfoÜberblick.SuspendLayout();
            this.tableLayoutPanelOverview.SuspendLayout();
            this.tableLayoutPanelGroups.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            this.tableLayoutPanelSystem.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).BeginInit();
            this.ultraGroupBox3.SuspendLayout();
            this.tableLayoutPanelEnergy.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox4)).BeginInit();
            this.ultraGroupBox4.SuspendLayout();
            this.tableLayoutPanelEnvironment.SuspendLayout();
            this.panelDiagramm.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ergebnisDiagramm)).BeginInit();
            this.InfoErgebnisse.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // imageListBig
            // 
            this.imageListBig.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListBig.ImageStream")));
            this.imageListBig.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListBig.Images.SetKeyName(0, "");
            this.imageListBig.Images.SetKeyName(1, "");
            // 
            // imageListSmall
            // 
            this.imageListSmall.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListSmall.ImageStream")));
            this.imageListSmall.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListSmall.Images.SetKeyName(0, "");
            // 
            // contextMenuCopy
            // 
            this.contextMenuCopy.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemKopieren});
            this.contextMenuCopy.Name = "contextMenuStrip3";
            resources.ApplyResources(this.contextMenuCopy, "contextMenuCopy");
            // 
            // menuItemKopieren
            // 
            resources.ApplyResources(this.menuItemKopieren, "menuItemKopieren");
            this.menuItemKopieren.Name = "menuItemKopieren";
            this.menuItemKopieren.Click += new System.EventHandler(this.ContextKopieren_Click);
            // 
            // tableLayoutPanelMain
            // 
            this.tableLayoutPanelMain.BackColor = System.Drawing.SystemColors.HighlightText;
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.groupBoxMain, 1, 2);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // groupBoxMain
            // 
            this.groupBoxMain.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RectangularSolid;
            this.tableLayoutPanelMain.SetColumnSpan(this.groupBoxMain, 6);
            this.groupBoxMain.Controls.Add(this.splitContainer);
            resources.ApplyResources(this.groupBoxMain, "groupBoxMain");
            this.groupBoxMain.Name = "groupBoxMain";
            // 
            // splitContainer
            // 
            resources.ApplyResources(this.splitContainer, "splitContainer");
            this.splitContainer.BackColor = System.Drawing.SystemColors.Control;
            this.splitContainer.Name = "splitContainer";
            // 
            // splitContainer.Panel1
            // 
            this.splitContainer.Panel1.Controls.Add(this.Ergebnisbaum);
            // 
            // splitContainer.Panel2
            // 
            this.splitContainer.Panel2.Controls.Add(this.InfoBarcodeFwA);
            this.splitContainer.Panel2.Controls.Add(this.InfoÖkonPerf);
            this.splitContainer.Panel2.Controls.Add(this.InfoÜberblick);
            this.splitContainer.Panel2.Controls.Add(this.panelDiagramm);
            this.splitContainer.Panel2.Controls.Add(this.InfoErgebnisse);
            // 
            // Ergebnisbaum
            // 
            resources.ApplyResources(this.Ergebnisbaum, "Ergebnisbaum");
            appearance1.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            this.Ergebnisbaum.Appearance = appearance1;
            this.Ergebnisbaum.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            this.Ergebnisbaum.ColumnSettings.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None;
            this.Ergebnisbaum.ColumnSettings.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            this.Ergebnisbaum.ColumnSettings.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded4;
            this.Ergebnisbaum.ColumnSettings.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            appearance2.BackColor = System.Drawing.Color.White;
            appearance2.BackColor2 = System.Drawing.Color.White;
            appearance2.BorderColor = System.Drawing.Color.White;
            appearance2.BorderColor2 = System.Drawing.Color.White;
            appearance2.BorderColor3DBase = System.Drawing.Color.White;
            appearance2.ForeColor = System.Drawing.Color.White;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this.Ergebnisbaum.ColumnSettings.ColumnHeaderAppearance = appearance2;
            appearance3.BorderColor = System.Drawing.Color.Transparent;
            appearance3.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            ultraTreeColumnSet1.CellAppearance = appearance3;
            appearance4.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData|";
            ultraTreeNodeColumn1.ActiveCellAppearance = appearance4;
            ultraTreeNodeColumn1.Key = "Text";
            ultraTreeNodeColumn1.LayoutInfo.PreferredCellSize = new System.Drawing.Size(150, 24);
            ultraTreeNodeColumn1.LayoutInfo.PreferredLabelSize = new System.Drawing.Size(150, 26);
            ultraTreeNodeColumn1.LayoutInfo.SpanX = 2;
            ultraTreeNodeColumn1.LayoutInfo.SpanY = 2;
            ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn1);
            ultraTreeColumnSet1.Key = "l";
            appearance5.BorderColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData|";
            ultraTreeColumnSet3.CellAppearance = appearance5;
            ultraTreeNodeColumn3.Key = "Text";
            ultraTreeColumnSet3.Columns.Add(ultraTreeNodeColumn3);
            ultraTreeColumnSet3.Key = "t";
            this.Ergebnisbaum.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet1);
            this.Ergebnisbaum.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet3);
            this.Ergebnisbaum.ColumnSettings.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            this.Ergebnisbaum.ColumnSettings.LabelPosition = Infragistics.Win.UltraWinTree.NodeLayoutLabelPosition.None;
            ultraTreeColumnSet5.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeColumnSet5.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeColumnSet5.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            ultraTreeColumnSet5.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            this.Ergebnisbaum.ColumnSettings.RootColumnSet = ultraTreeColumnSet5;
            this.Ergebnisbaum.ColumnSettings.ShowBandNodes = Infragistics.Win.UltraWinTree.ShowBandNodes.Never;
            this.Ergebnisbaum.ColumnSettings.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            this.Ergebnisbaum.FullRowSelect = true;
            this.Ergebnisbaum.HideExpansionIndicators = Infragistics.Win.UltraWinTree.HideExpansionIndicators.Never;
            this.Ergebnisbaum.HideSelection = false;
            this.Ergebnisbaum.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.Ergebnisbaum.Name = "Ergebnisbaum";
            this.Ergebnisbaum.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.Ergebnisbaum.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Dotted;
            ultraTreeNode1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
            ultraTreeNode1.LeftImages.Add("NewAppIcon.ico");
            resources.ApplyResources(ultraTreeNode9, "ultraTreeNode9");
            ultraTreeNode9.ForceApplyResources = "";
            ultraTreeNode1.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode9});
            resources.ApplyResources(ultraTreeNode1, "Node 0");
            ultraTreeNode1.ForceApplyResources = "";
            this.Ergebnisbaum.Nodes.AddRange(new Infragistics.Win.UltraWinTree.UltraTreeNode[] {
            ultraTreeNode1});
            appearance6.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData|";
            _override1.ActiveNodeAppearance = appearance6;
            appearance7.ForeColor = System.Drawing.Color.Black;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData|";
            _override1.SelectedNodeAppearance = appearance7;
            this.Ergebnisbaum.Override = _override1;
            this.Ergebnisbaum.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.ShowIfNeeded;
            this.Ergebnisbaum.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.FreeForm;
            this.Ergebnisbaum.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.Ergebnisbaum_AfterNodeSelect);
            // 
            // InfoBarcodeFwA
            // 
            resources.ApplyResources(this.InfoBarcodeFwA, "InfoBarcodeFwA");
            this.InfoBarcodeFwA.Name = "InfoBarcodeFwA";
            // 
            // InfoÖkonPerf
            // 
            this.InfoÖkonPerf.Controls.Add(this.pictureBoxInfo);
            resources.ApplyResources(this.InfoÖkonPerf, "InfoÖkonPerf");
            this.InfoÖkonPerf.Name = "InfoÖkonPerf";
            // 
            // pictureBoxInfo
            // 
            resources.ApplyResources(this.pictureBoxInfo, "pictureBoxInfo");
            this.pictureBoxInfo.Name = "pictureBoxInfo";
            this.pictureBoxInfo.TabStop = false;
            // 
            // InfoÜberblick
            // 
            this.InfoÜberblick.Controls.Add(this.tableLayoutPanelOverview);
            resources.ApplyResources(this.InfoÜberblick, "InfoÜberblick");
            this.InfoÜberblick.Name = "InfoÜberblick";
            // 
            // tableLayoutPanelOverview
            // 
            resources.ApplyResources(this.tableLayoutPanelOverview, "tableLayoutPanelOverview");
            this.tableLayoutPanelOverview.Controls.Add(this.tableLayoutPanelGroups, 0, 1);
            this.tableLayoutPanelOverview.Controls.Add(this.panelOverviewChart, 0, 3);
            this.tableLayoutPanelOverview.Name = "tableLayoutPanelOverview";
            this.tableLayoutPanelOverview.Resize += new System.EventHandler(this.ultraTabPageControl5_Resize);
            // 
            // tableLayoutPanelGroups
            // 
            resources.ApplyResources(this.tableLayoutPanelGroups, "tableLayoutPanelGroups");
            this.tableLayoutPanelGroups.Controls.Add(this.ultraGroupBox2, 0, 0);
            this.tableLayoutPanelGroups.Controls.Add(this.ultraGroupBox3, 1, 0);
            this.tableLayoutPanelGroups.Controls.Add(this.ultraGroupBox4, 0, 1);
            this.tableLayoutPanelGroups.Name = "tableLayoutPanelGroups";
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.tableLayoutPanelSystem);
            resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            // 
            // tableLayoutPanelSystem
            // 
            resources.ApplyResources(this.tableLayoutPanelSystem, "tableLayoutPanelSystem");
            this.tableLayoutPanelSystem.Controls.Add(this.lblPAC, 0, 0);
            this.tableLayoutPanelSystem.Controls.Add(this.lblPDC, 1, 0);
            this.tableLayoutPanelSystem.Controls.Add(this.lblEacYear, 0, 1);
            this.tableLayoutPanelSystem.Controls.Add(this.lblErtrag, 1, 1);
            this.tableLayoutPanelSystem.Controls.Add(this.lblPRatio, 0, 2);
            this.tableLayoutPanelSystem.Controls.Add(this.lblSystemCosts, 1, 2);
            this.tableLayoutPanelSystem.Name = "tableLayoutPanelSystem";
            // 
            // lblPAC
            // 
            resources.ApplyResources(this.lblPAC, "lblPAC");
            this.lblPAC.Name = "lblPAC";
            // 
            // lblPDC
            // 
            resources.ApplyResources(this.lblPDC, "lblPDC");
            this.lblPDC.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblPDC.Name = "lblPDC";
            // 
            // lblEacYear
            // 
            resources.ApplyResources(this.lblEacYear, "lblEacYear");
            this.lblEacYear.Name = "lblEacYear";
            // 
            // lblErtrag
            // 
            resources.ApplyResources(this.lblErtrag, "lblErtrag");
            this.lblErtrag.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblErtrag.Name = "lblErtrag";
            // 
            // lblPRatio
            // 
            resources.ApplyResources(this.lblPRatio, "lblPRatio");
            this.lblPRatio.Name = "lblPRatio";
            // 
            // lblSystemCosts
            // 
            resources.ApplyResources(this.lblSystemCosts, "lblSystemCosts");
            this.lblSystemCosts.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblSystemCosts.Name = "lblSystemCosts";
            // 
            // ultraGroupBox3
            // 
            this.ultraGroupBox3.Controls.Add(this.tableLayoutPanelEnergy);
            resources.ApplyResources(this.ultraGroupBox3, "ultraGroupBox3");
            this.ultraGroupBox3.Name = "ultraGroupBox3";
            // 
            // tableLayoutPanelEnergy
            // 
            resources.ApplyResources(this.tableLayoutPanelEnergy, "tableLayoutPanelEnergy");
            this.tableLayoutPanelEnergy.Controls.Add(this.lblDirectConsmumption, 0, 0);
            this.tableLayoutPanelEnergy.Controls.Add(this.lblSelfconsumption, 1, 0);
            this.tableLayoutPanelEnergy.Controls.Add(this.lblPowerProducedFromPV, 0, 1);
            this.tableLayoutPanelEnergy.Controls.Add(this.lblPowerProducedby, 1, 1);
            this.tableLayoutPanelEnergy.Controls.Add(this.lblPowerBalanceToGrid, 0, 2);
            this.tableLayoutPanelEnergy.Controls.Add(this.lblPowerBalanceFromGrid, 1, 2);
            this.tableLayoutPanelEnergy.Name = "tableLayoutPanelEnergy";
            // 
            // lblDirectConsmumption
            // 
            resources.ApplyResources(this.lblDirectConsmumption, "lblDirectConsmumption");
            this.lblDirectConsmumption.Name = "lblDirectConsmumption";
            // 
            // lblSelfconsumption
            // 
            resources.ApplyResources(this.lblSelfconsumption, "lblSelfconsumption");
            this.lblSelfconsumption.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblSelfconsumption.Name = "lblSelfconsumption";
            // 
            // lblPowerProducedFromPV
            // 
            resources.ApplyResources(this.lblPowerProducedFromPV, "lblPowerProducedFromPV");
            this.lblPowerProducedFromPV.Name = "lblPowerProducedFromPV";
            // 
            // lblPowerProducedby
            // 
            resources.ApplyResources(this.lblPowerProducedby, "lblPowerProducedby");
            this.lblPowerProducedby.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblPowerProducedby.Name = "lblPowerProducedby";
            // 
            // lblPowerBalanceToGrid
            // 
            resources.ApplyResources(this.lblPowerBalanceToGrid, "lblPowerBalanceToGrid");
            this.lblPowerBalanceToGrid.Name = "lblPowerBalanceToGrid";
            // 
            // lblPowerBalanceFromGrid
            // 
            resources.ApplyResources(this.lblPowerBalanceFromGrid, "lblPowerBalanceFromGrid");
            this.lblPowerBalanceFromGrid.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblPowerBalanceFromGrid.Name = "lblPowerBalanceFromGrid";
            // 
            // ultraGroupBox4
            // 
            appearance8.ForeColor = System.Drawing.Color.Cyan;
            resources.ApplyResources(appearance8, "appearance8");
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            appearance8.ForceApplyResources = "FontData|";
            this.ultraGroupBox4.Appearance = appearance8;
            this.tableLayoutPanelGroups.SetColumnSpan(this.ultraGroupBox4, 2);
            this.ultraGroupBox4.Controls.Add(this.tableLayoutPanelEnvironment);
            resources.ApplyResources(this.ultraGroupBox4, "ultraGroupBox4");
            this.ultraGroupBox4.Name = "ultraGroupBox4";
            // 
            // tableLayoutPanelEnvironment
            // 
            resources.ApplyResources(this.tableLayoutPanelEnvironment, "tableLayoutPanelEnvironment");
            this.tableLayoutPanelEnvironment.Controls.Add(this.lblPrimaryEnergy, 0, 0);
            this.tableLayoutPanelEnvironment.Controls.Add(this.lblCumualativeEnergy, 1, 0);
            this.tableLayoutPanelEnvironment.Controls.Add(this.lblCF, 3, 0);
            this.tableLayoutPanelEnvironment.Controls.Add(this.lblSPA, 4, 0);
            this.tableLayoutPanelEnvironment.Name = "tableLayoutPanelEnvironment";
            // 
            // lblPrimaryEnergy
            // 
            resources.ApplyResources(this.lblPrimaryEnergy, "lblPrimaryEnergy");
            this.lblPrimaryEnergy.Name = "lblPrimaryEnergy";
            // 
            // lblCumualativeEnergy
            // 
            resources.ApplyResources(this.lblCumualativeEnergy, "lblCumualativeEnergy");
            this.lblCumualativeEnergy.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblCumualativeEnergy.Name = "lblCumualativeEnergy";
            // 
            // lblCF
            // 
            resources.ApplyResources(this.lblCF, "lblCF");
            this.lblCF.Name = "lblCF";
            // 
            // lblSPA
            // 
            resources.ApplyResources(this.lblSPA, "lblSPA");
            this.lblSPA.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblSPA.Name = "lblSPA";
            // 
            // panelOverviewChart
            // 
            resources.ApplyResources(this.panelOverviewChart, "panelOverviewChart");
            this.panelOverviewChart.Name = "panelOverviewChart";
            // 
            // panelDiagramm
            // 
            this.panelDiagramm.Controls.Add(this.ergebnisDiagramm);
            resources.ApplyResources(this.panelDiagramm, "panelDiagramm");
            this.panelDiagramm.Name = "panelDiagramm";
            this.panelDiagramm.Resize += new System.EventHandler(this.panel33_Resize);
            // 
            // ergebnisDiagramm
            // 
            this.ergebnisDiagramm.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart;
            // 
            // ergebnisDiagramm
            // 
            this.ergebnisDiagramm.Axis.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            paintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement1.Fill = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            this.ergebnisDiagramm.Axis.PE = paintElement1;
            // 
            // ergebnisDiagramm
            // 
            this.ergebnisDiagramm.Axis.X.Extent = 19;
            this.ergebnisDiagramm.Axis.X.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.ergebnisDiagramm.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ergebnisDiagramm.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL><DATA_VALUE:#.##>";
            this.ergebnisDiagramm.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.FormatString = "";
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.X.Labels.SeriesLabels.Visible = false;
            this.ergebnisDiagramm.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.X.LineColor = System.Drawing.Color.DimGray;
            this.ergebnisDiagramm.Axis.X.LineThickness = 1;
            this.ergebnisDiagramm.Axis.X.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ergebnisDiagramm.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.ergebnisDiagramm.Axis.X.MajorGridLines.Visible = false;
            this.ergebnisDiagramm.Axis.X.Margin.Far.Value = 9.2307692307692317;
            this.ergebnisDiagramm.Axis.X.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ergebnisDiagramm.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.X.MinorGridLines.Visible = false;
            this.ergebnisDiagramm.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ergebnisDiagramm.Axis.X.Visible = true;
            this.ergebnisDiagramm.Axis.X2.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ergebnisDiagramm.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ergebnisDiagramm.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ergebnisDiagramm.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ergebnisDiagramm.Axis.X2.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ergebnisDiagramm.Axis.X2.Labels.SeriesLabels.FormatString = "";
            this.ergebnisDiagramm.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ergebnisDiagramm.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ergebnisDiagramm.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.X2.Labels.Visible = false;
            this.ergebnisDiagramm.Axis.X2.LineThickness = 1;
            this.ergebnisDiagramm.Axis.X2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ergebnisDiagramm.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.X2.MajorGridLines.Visible = true;
            this.ergebnisDiagramm.Axis.X2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ergebnisDiagramm.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.X2.MinorGridLines.Visible = false;
            this.ergebnisDiagramm.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ergebnisDiagramm.Axis.X2.Visible = false;
            // 
            // ergebnisDiagramm
            // 
            this.ergebnisDiagramm.Axis.Y.Extent = 38;
            this.ergebnisDiagramm.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ergebnisDiagramm.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.ergebnisDiagramm.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Y.Labels.SeriesLabels.FormatString = "";
            this.ergebnisDiagramm.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ergebnisDiagramm.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Y.LineColor = System.Drawing.Color.DimGray;
            this.ergebnisDiagramm.Axis.Y.LineThickness = 1;
            this.ergebnisDiagramm.Axis.Y.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ergebnisDiagramm.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Y.MajorGridLines.Visible = true;
            this.ergebnisDiagramm.Axis.Y.Margin.Far.Value = 5.4545454545454541;
            this.ergebnisDiagramm.Axis.Y.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ergebnisDiagramm.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Y.MinorGridLines.Visible = false;
            this.ergebnisDiagramm.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.ergebnisDiagramm.Axis.Y.TickmarkInterval = 200D;
            this.ergebnisDiagramm.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ergebnisDiagramm.Axis.Y.Visible = true;
            this.ergebnisDiagramm.Axis.Y2.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ergebnisDiagramm.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.Y2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ergebnisDiagramm.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Y2.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ergebnisDiagramm.Axis.Y2.Labels.SeriesLabels.FormatString = "";
            this.ergebnisDiagramm.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Y2.Labels.Visible = false;
            this.ergebnisDiagramm.Axis.Y2.LineThickness = 1;
            this.ergebnisDiagramm.Axis.Y2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ergebnisDiagramm.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Y2.MajorGridLines.Visible = true;
            this.ergebnisDiagramm.Axis.Y2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ergebnisDiagramm.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Y2.MinorGridLines.Visible = false;
            this.ergebnisDiagramm.Axis.Y2.TickmarkInterval = 200D;
            this.ergebnisDiagramm.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ergebnisDiagramm.Axis.Y2.Visible = false;
            // 
            // ergebnisDiagramm
            // 
            this.ergebnisDiagramm.Axis.Z.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ergebnisDiagramm.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.Z.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.ergebnisDiagramm.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Z.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ergebnisDiagramm.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Z.Labels.Visible = false;
            this.ergebnisDiagramm.Axis.Z.LineThickness = 1;
            this.ergebnisDiagramm.Axis.Z.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ergebnisDiagramm.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Z.MajorGridLines.Visible = true;
            this.ergebnisDiagramm.Axis.Z.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ergebnisDiagramm.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Z.MinorGridLines.Visible = false;
            this.ergebnisDiagramm.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ergebnisDiagramm.Axis.Z.Visible = false;
            this.ergebnisDiagramm.Axis.Z2.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ergebnisDiagramm.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.Z2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ergebnisDiagramm.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Z2.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.ergebnisDiagramm.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ergebnisDiagramm.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ergebnisDiagramm.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ergebnisDiagramm.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ergebnisDiagramm.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.Axis.Z2.Labels.Visible = false;
            this.ergebnisDiagramm.Axis.Z2.LineThickness = 1;
            this.ergebnisDiagramm.Axis.Z2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ergebnisDiagramm.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Z2.MajorGridLines.Visible = true;
            this.ergebnisDiagramm.Axis.Z2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ergebnisDiagramm.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ergebnisDiagramm.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ergebnisDiagramm.Axis.Z2.MinorGridLines.Visible = false;
            this.ergebnisDiagramm.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ergebnisDiagramm.Axis.Z2.Visible = false;
            resources.ApplyResources(this.ergebnisDiagramm, "ergebnisDiagramm");
            this.ergebnisDiagramm.Border.Color = System.Drawing.Color.Transparent;
            this.ergebnisDiagramm.Border.CornerRadius = 10;
            this.ergebnisDiagramm.ColorModel.AlphaLevel = ((byte)(150));
            this.ergebnisDiagramm.ColorModel.ColorBegin = System.Drawing.Color.PaleGreen;
            this.ergebnisDiagramm.ColorModel.ColorEnd = System.Drawing.Color.ForestGreen;
            this.ergebnisDiagramm.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear;
            this.ergebnisDiagramm.CompositeChart.Legends.Add(compositeLegend1);
            xySeries1.Data.ValueXColumn = "";
            xySeries1.Data.ValueYColumn = "";
            xySeries1.Key = "xySeries1";
            paintElement2.Fill = System.Drawing.Color.Black;
            xySeries1.PEs.AddRange(new Infragistics.UltraChart.Resources.Appearance.PaintElement[] {
            paintElement2,
            paintElement3,
            paintElement4});
            paintElement5.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement5.Fill = System.Drawing.Color.Maroon;
            paintElement5.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Vertical;
            paintElement5.FillStopColor = System.Drawing.Color.Black;
            paintElement5.Hatch = Infragistics.UltraChart.Shared.Styles.FillHatchStyle.Vertical;
            xYDataPoint1.PE = paintElement5;
            xYDataPoint1.ValueX = 1D;
            xYDataPoint1.ValueY = -600D;
            paintElement6.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement6.Fill = System.Drawing.Color.Black;
            paintElement6.FillGradientStyle = Infragistics.UltraChart.Shared.Styles.GradientStyle.Vertical;
            paintElement6.FillOpacity = ((byte)(0));
            paintElement6.FillStopColor = System.Drawing.Color.Black;
            paintElement6.Hatch = Infragistics.UltraChart.Shared.Styles.FillHatchStyle.None;
            xYDataPoint2.PE = paintElement6;
            xYDataPoint2.ValueX = 2D;
            xYDataPoint2.ValueY = -400D;
            paintElement7.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            xYDataPoint3.PE = paintElement7;
            xYDataPoint3.ValueX = 3D;
            xYDataPoint3.ValueY = -200D;
            paintElement8.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            xYDataPoint4.PE = paintElement8;
            xYDataPoint4.ValueX = 4D;
            paintElement9.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            xYDataPoint5.PE = paintElement9;
            xYDataPoint5.ValueX = 5D;
            xYDataPoint5.ValueY = 200D;
            paintElement10.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            xYDataPoint6.PE = paintElement10;
            xYDataPoint6.ValueX = 6D;
            xYDataPoint6.ValueY = 400D;
            paintElement11.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            xYDataPoint7.PE = paintElement11;
            xYDataPoint7.ValueX = 7D;
            xYDataPoint7.ValueY = 600D;
            xySeries1.Points.Add(xYDataPoint1);
            xySeries1.Points.Add(xYDataPoint2);
            xySeries1.Points.Add(xYDataPoint3);
            xySeries1.Points.Add(xYDataPoint4);
            xySeries1.Points.Add(xYDataPoint5);
            xySeries1.Points.Add(xYDataPoint6);
            xySeries1.Points.Add(xYDataPoint7);
            this.ergebnisDiagramm.CompositeChart.Series.AddRange(new Infragistics.UltraChart.Data.Series.ISeries[] {
            xySeries1});
            this.ergebnisDiagramm.ContextMenuStrip = this.contextMenuCopy;
            this.ergebnisDiagramm.Effects.Effects.Add(gradientEffect1);
            this.ergebnisDiagramm.Effects.Enabled = false;
            this.ergebnisDiagramm.Legend.BackgroundColor = System.Drawing.Color.Transparent;
            this.ergebnisDiagramm.Legend.BorderColor = System.Drawing.Color.Transparent;
            this.ergebnisDiagramm.Legend.BorderThickness = 0;
            // 
            // ergebnisDiagramm
            // 
            this.ergebnisDiagramm.Legend.DataAssociation = Infragistics.UltraChart.Shared.Styles.ChartTypeData.Series;
            this.ergebnisDiagramm.Legend.Margins.Bottom = 1;
            this.ergebnisDiagramm.Legend.Margins.Left = 1;
            this.ergebnisDiagramm.Legend.Margins.Right = 1;
            this.ergebnisDiagramm.Legend.Margins.Top = 1;
            this.ergebnisDiagramm.Legend.MoreIndicatorText = resources.GetString("ergebnisDiagramm.Legend.MoreIndicatorText");
            this.ergebnisDiagramm.Legend.SpanPercentage = 10;
            this.ergebnisDiagramm.Legend.Visible = true;
            this.ergebnisDiagramm.Name = "ergebnisDiagramm";
            // 
            // ergebnisDiagramm
            // 
            this.ergebnisDiagramm.TitleBottom.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F);
            this.ergebnisDiagramm.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.TitleBottom.Margins.Bottom = 1;
            this.ergebnisDiagramm.TitleBottom.Margins.Left = 1;
            this.ergebnisDiagramm.TitleBottom.Margins.Right = 1;
            this.ergebnisDiagramm.TitleBottom.Margins.Top = 1;
            this.ergebnisDiagramm.TitleBottom.Text = resources.GetString("ergebnisDiagramm.TitleBottom.Text");
            this.ergebnisDiagramm.TitleLeft.Extent = 34;
            this.ergebnisDiagramm.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.TitleLeft.Margins.Bottom = 1;
            this.ergebnisDiagramm.TitleLeft.Margins.Left = 1;
            this.ergebnisDiagramm.TitleLeft.Margins.Right = 1;
            this.ergebnisDiagramm.TitleLeft.Margins.Top = 1;
            this.ergebnisDiagramm.TitleLeft.Text = resources.GetString("ergebnisDiagramm.TitleLeft.Text");
            this.ergebnisDiagramm.TitleLeft.Visible = true;
            this.ergebnisDiagramm.TitleLeft.WrapText = true;
            this.ergebnisDiagramm.TitleTop.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold);
            this.ergebnisDiagramm.TitleTop.FontColor = System.Drawing.Color.DarkSlateGray;
            this.ergebnisDiagramm.TitleTop.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ergebnisDiagramm.TitleTop.Text = resources.GetString("ergebnisDiagramm.TitleTop.Text");
            this.ergebnisDiagramm.Tooltips.FormatString = "<SERIES_LABEL>";
            this.ergebnisDiagramm.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray;
            this.ergebnisDiagramm.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray;
            // 
            // InfoErgebnisse
            // 
            resources.ApplyResources(this.InfoErgebnisse, "InfoErgebnisse");
            this.InfoErgebnisse.Controls.Add(this.panelGridBorder);
            this.InfoErgebnisse.Controls.Add(this.dataGridView1);
            this.InfoErgebnisse.Name = "InfoErgebnisse";
            // 
            // panelGridBorder
            // 
            resources.ApplyResources(this.panelGridBorder, "panelGridBorder");
            this.panelGridBorder.Name = "panelGridBorder";
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeColumns = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.ColumnHeadersVisible = false;
            this.dataGridView1.ContextMenuStrip = this.contextMenuCopy;
            resources.ApplyResources(this.dataGridView1, "dataGridView1");
            this.dataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.RowTemplate.Height = 18;
            this.dataGridView1.RowTemplate.ReadOnly = true;
            this.dataGridView1.ShowCellToolTips = false;
            this.dataGridView1.Resize += new System.EventHandler(this.dataGridView1_Resize);
            // 
            // ucResults
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.SystemColors.HighlightText;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Name = "ucResults";
            this.Tag = "ucResults";
            this.contextMenuCopy.ResumeLayout(false);
            this.tableLayoutPanelMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxMain)).EndInit();
            this.groupBoxMain.ResumeLayout(false);
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel2.ResumeLayout(false);
            this.splitContainer.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
            this.splitContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.Ergebnisbaum)).EndInit();
            this.InfoÖkonPerf.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo)).EndInit();
            this.InfoÜberblick.ResumeLayout(false);
            this.tableLayoutPanelOverview.ResumeLayout(false);
            this.tableLayoutPanelGroups.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            this.tableLayoutPanelSystem.ResumeLayout(false);
            this.tableLayoutPanelSystem.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).EndInit();
            this.ultraGroupBox3.ResumeLayout(false);
            this.tableLayoutPanelEnergy.ResumeLayout(false);
            this.tableLayoutPanelEnergy.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox4)).EndInit();
            this.ultraGroupBox4.ResumeLayout(false);
            this.tableLayoutPanelEnvironment.ResumeLayout(false);
            this.tableLayoutPanelEnvironment.PerformLayout();
            this.panelDiagramm.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ergebnisDiagramm)).EndInit();
            this.InfoErgebnisse.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        #endregion
    }
}
