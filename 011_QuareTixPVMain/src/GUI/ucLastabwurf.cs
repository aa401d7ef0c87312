/*
 * A WinForms user control that shows the consumption of one load group in three parts (imported
 * profile, load profile and single consumers) as yearly kWh labels and as a stacked monthly column
 * chart. The constructor derives a three-colour palette, builds the controls and then draws the
 * page from the group. Adding a load profile or single consumers runs an external dialog that
 * writes an XML file at a path chosen by the group's level. The control then reloads that file
 * through the presenter and replaces the list on the group. After an add, import or delete, the
 * control redraws the page, re-evaluates the delete buttons and raises CheckBoxChanged so the
 * caller's handler can react.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using System.Xml;
using System.Xml.Linq;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;


namespace QuareTix.PV.Main.GUI
{
    public class ucLastabwurf : UserControl
    {
        /// <summary>
        /// Selects which of the three consumption parts an operation targets; used to pick the file
        /// path in GetVerbrauchPath.
        /// </summary>
        private enum VerbrauchArt
        {
            profil = 0,
            import = 1,
            einzel = 2
        }

        /// <summary>
        /// The group whose lists this control reads, replaces and clears; fixed for the lifetime of
        /// the control.
        /// </summary>
        readonly VerbrauchGruppe _verbraucherGrup;

        /// <summary>
        /// Three colours: index 0 for import, 1 for load profile and 2 for single consumers,
        /// matched to the swatch panels and chart series in UpdatePage.
        /// </summary>
        private Color[] _barChartPalette;
        /// <summary>
        /// Raised after each add, import or delete; the constructor subscribes the setInformation
        /// handler passed in.
        /// </summary>
        private event EventHandler CheckBoxChanged;

        private IContainer components = null;
        private TableLayoutPanel tableLayoutPanelMain;
        private LinkLabel linklblDiagramm;
        private Button btnAddLastprofil;
        private Button btnAddEinzel;
        private Label lblLastprofil;
        private Label lblEinzelverbraucher;
        private Label lbEnergieProfil;
        private Label lbEnergieEinzelverbraucher;
        private Label lblImport;
        private Button btnImportierteProfile;
        private Label lblEnergieImport;
        private Button btnDeleteEinzelverbrauch;
        private Button btnDeleteProfil;
        private Button btnDeleteImport;
        private Chart chartMain;
        private Panel panelImport;
        private Panel panelLastprofil;
        private Panel panelEinzelVerbraucher;
        private ContextMenuStrip cmsDiagram;
        private ToolStripMenuItem copyToClipboardToolStripMenuItem;
        private Label lblEinheitImport;
        private Label lblEinheitProfil;
        private Label lblEinheitEinzel;

        private IVerbrauchOffGridPresenter VerbrauchPresenter { get; set; }

        public ucLastabwurf(IVerbrauchOffGridPresenter presenter, VerbrauchGruppe verbraucherGrup, Color color, EventHandler setInformation)
        {
            // Default palette, replaced below when a non-white colour is given.
            _barChartPalette = ColorsPV.Instance.StackedBarChartPalette;
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);

            VerbrauchPresenter = presenter;

            _verbraucherGrup = verbraucherGrup;

            // Derives a lighter, the given and a darker shade, capped at 255 and truncated by the
            // cast; e.g. (100,150,250) gives (120,180,255), (100,150,250), (80,120,200).
            if (color != Color.White)
            {
                _barChartPalette = new[]
                                     {Color.FromArgb((int) Math.Min(255, color.R*1.2), (int) Math.Min(255, color.G*1.2), (int) Math.Min(255, color.B*1.2)), 
                                      color, 
                                      Color.FromArgb((int) Math.Min(255, color.R*0.8), (int) Math.Min(255, color.G*0.8), (int) Math.Min(255, color.B*0.8))};
            }

            CheckBoxChanged += setInformation;

            // Must follow InitializeComponent, because it changes a row of the layout table and
            // fills labels and chart.
            InitializeVerbraucherGruppe();
            EnableButtons();
        }

        /// <summary>
        /// Title for the chart dialog: plain consumption when not off-grid, otherwise chosen by the
        /// group's shedding level.
        /// </summary>
        private string Titel
        {
            get
            {
                if (!ModelClass.Instance.SystemData.OffGrid)
                    return Resources.RS_Verbrauch;

                if (_verbraucherGrup.IsKeinLastabwurf)
                    return Resources.RS_VerbrauchOhneLastabwurf;

                // Any group that is neither without shedding nor level 1 gets the suffix 2.
                return _verbraucherGrup.IsLastabwurf1 ? Resources.RS_VerbrauchLastabwurf + " 1" : Resources.RS_VerbrauchLastabwurf + " 2";
            }
        }

        /// <summary>
        /// Picks the XML path for single consumers or load profile; a later level check overrides
        /// an earlier one, so level 2 wins if both flags are set.
        /// </summary>
        private XmlDocument OpenAddVerbraucherDialog(bool einzel)
        {
            var xmlDoc = new XmlDocument();
            string pathConfig = einzel ? ConfigInfo.VerbrauchEinzelKeinLastabwurfPath : ConfigInfo.VerbrauchLastKeinLastabwurfPath;

            if (_verbraucherGrup.IsLastabwurf1)
                pathConfig = einzel ? ConfigInfo.VerbrauchEinzelPrio1Path : ConfigInfo.VerbrauchLastPrio1Path;

            if (_verbraucherGrup.IsLastabwurf2)
                pathConfig = einzel ? ConfigInfo.VerbrauchEinzelPrio2Path : ConfigInfo.VerbrauchLastPrio2Path;

            var wrapper = new PvsolWrapper();
            wrapper.VerbraucherDialogStarten(pathConfig, einzel);

            // Reads back the file at the same path that the dialog was started with.
            xmlDoc.Load(pathConfig);

            return xmlDoc;
        }

        private void UpdateJahreswertLabels()
        {
            lbEnergieProfil.Text = _verbraucherGrup.Lastprofil.JahreswertkWh.ToInvString();
            lbEnergieEinzelverbraucher.Text = _verbraucherGrup.Einzelverbraucher.JahreswertkWh.ToInvString();
            lblEnergieImport.Text = _verbraucherGrup.ImportedLastprofil.Values.JahreswertkWh.ToInvString();
        }

        private void InitializeVerbraucherGruppe()
        {
            // Row 3 holds the diagram link, so groups without shedding hide it by giving the row
            // zero height.
            if (_verbraucherGrup.IsKeinLastabwurf)
                tableLayoutPanelMain.RowStyles[3].Height = 0;

            RefreshPage();
        }

        public void RefreshPage()
        {
            UpdateJahreswertLabels();
            UpdatePage(_verbraucherGrup);
        }

        /// <summary>
        /// Builds one row per month as [import, profile, single], in the same order as seriesName
        /// and the palette, and hands the rows to the presenter and the chart configuration.
        /// </summary>
        private void UpdatePage(VerbrauchGruppe verbraucherGruppe)
        {
            // The loop count comes from the group's summed monthly list, while the three part
            // lists are padded to 12 entries below.
            List<double> monthlyValuesWatt = verbraucherGruppe.LastSummeW.MonateInkWh;
            List<double> monthlyValuesImport = GetMonthlyValues(verbraucherGruppe.ImportedLastprofil.Values.MonateInkWh);
            List<double> monthlyValuesProfil = GetMonthlyValues(verbraucherGruppe.Lastprofil.MonateInkWh);
            List<double> monthlyValuesEinzel = GetMonthlyValues(verbraucherGruppe.Einzelverbraucher.MonateInkWh);
            var monateInkWh = new List<double[]>();

            for (int index = 0; index < monthlyValuesWatt.Count; index++)
            {
                double monatImport = monthlyValuesImport[index];
                double monatProfil = monthlyValuesProfil[index];
                double monatEinzel = monthlyValuesEinzel[index];

                monateInkWh.Add(new[] {monatImport, monatProfil, monatEinzel});
            }

            panelImport.BackColor = _barChartPalette[0];
            panelLastprofil.BackColor = _barChartPalette[1];
            panelEinzelVerbraucher.BackColor = _barChartPalette[2];

            DataTable dataTable = VerbrauchPresenter.SetDataTable(monateInkWh);
            string[] seriesName = {Resources.RS_Import, Resources.RS_Lastprofile, Resources.RS_Einzelverbraucher};

            var chartConfig = new ChartConfig();
            chartConfig.SetDiagrammVerbraucher(dataTable, seriesName, chartMain, _barChartPalette);
        }

        /// <summary>
        /// A list with fewer than 12 entries (for example an empty list after a delete) is replaced
        /// by a new list of 12 zeros, and the caller's list is left unchanged; a list with 12 or
        /// more entries is returned as is.
        /// </summary>
        private List<double> GetMonthlyValues(List<double> lasten)
        {
            if (lasten.Count < 12)
            {
                lasten = new List<double>();
                for (int i = 0; i < 12; i++)
                {
                    lasten.Add(0);
                }
            }

            return lasten;
        }

        /// <summary>
        /// Order: the dialog writes the file, the presenter parses it, the group's list is
        /// replaced, then the page is redrawn, listeners are notified, collected errors are sent
        /// and the delete buttons are updated.
        /// </summary>
        private void ImportProfile(bool einzelVerbr)
        {
            XmlDocument xmlDoc = OpenAddVerbraucherDialog(einzelVerbr);
            Verbrauchsliste verbrauchListe = VerbrauchPresenter.LoadSystem(xmlDoc);

            if (einzelVerbr)
                _verbraucherGrup.Einzelverbraucher = verbrauchListe;
            else
                _verbraucherGrup.Lastprofil = verbrauchListe;

            RefreshPage();

            CheckBoxChanged(this, new EventArgs());
            ErrorController.Instance.CollectErrorsAndSend();
            EnableButtons();
        }

        /// <summary>
        /// Maps part and group level to a file path, with later blocks overriding earlier ones. The
        /// defaults differ: with no shedding, anything that is not profil first maps to the
        /// single-consumer path, while on levels 1 and 2 anything that is not einzel maps to the
        /// load path. import then overrides both. Example: import on level 1 gives the load Prio1
        /// path, then the imported Prio1 path. With none of the three flags set, the result is the
        /// empty string.
        /// </summary>
        private string GetVerbrauchPath(VerbrauchArt e)
        {
            string finalPathVerbr = string.Empty;
            
            if (_verbraucherGrup.IsKeinLastabwurf)
            {
                finalPathVerbr = e == VerbrauchArt.profil
                                                     ? ConfigInfo.VerbrauchLastKeinLastabwurfPath
                                                     : ConfigInfo.VerbrauchEinzelKeinLastabwurfPath;
                finalPathVerbr = VerbrauchArt.import == e ? ConfigInfo.VerbrauchImportedKeinLastabwurfPath : finalPathVerbr;
            }

            if (_verbraucherGrup.IsLastabwurf1)
            {
                finalPathVerbr = e == VerbrauchArt.einzel
                                                          ? ConfigInfo.VerbrauchEinzelPrio1Path
                                                          : ConfigInfo.VerbrauchLastPrio1Path;
                finalPathVerbr = e == VerbrauchArt.import ? ConfigInfo.VerbrauchImportedPrio1Path : finalPathVerbr;
            }

            if (_verbraucherGrup.IsLastabwurf2)
            {
                finalPathVerbr = e == VerbrauchArt.einzel
                                                          ? ConfigInfo.VerbrauchEinzelPrio2Path
                                                          : ConfigInfo.VerbrauchLastPrio2Path;
                finalPathVerbr = e == VerbrauchArt.import ? ConfigInfo.VerbrauchImportedPrio2Path : finalPathVerbr;
            }

            return finalPathVerbr;
        }

        /// <summary>
        /// Declining the confirmation leaves the list, the flag and the file untouched; otherwise
        /// the list is cleared, the group is marked changed, the page is redrawn with zero padding
        /// and the stored file is removed if present.
        /// </summary>
        private void DeleteVerbraucherGruppe(VerbrauchGruppe verbraucherGruppe, Verbrauchsliste verbrauchsliste, VerbrauchArt e)
        {
            if (MessageBox.Show(Resources.RS_ProfileEntfernen, Resources.rs_Bestaetigung, MessageBoxButtons.YesNo) != DialogResult.Yes)
                return;

            verbrauchsliste.Clear();
            verbraucherGruppe.HasChanged = true;
            RefreshPage();

            string path = GetVerbrauchPath(e);
            if (File.Exists(path))
                File.Delete(path);
        }

        /// <summary>
        /// Each delete button is enabled only while its matching part has data.
        /// </summary>
        private void EnableButtons()
        {
            btnDeleteImport.Enabled = _verbraucherGrup.ImportedLastprofil.Values.Vorhanden;
            btnDeleteProfil.Enabled = _verbraucherGrup.Lastprofil.Vorhanden;
            btnDeleteEinzelverbrauch.Enabled = _verbraucherGrup.Einzelverbraucher.Vorhanden;
        }

        private void linklblDiagramm_LinkClicked(object sender, EventArgs e)
        {
            // Opens a modal chart window for the group's priority and level, titled by Titel.
            var formChart = new FormChart(_verbraucherGrup.Prio, _verbraucherGrup.IsLastabwurf1)
            {
                Text = Titel
            };
            formChart.ShowDialog();
        }

        private void btnAddEinzel_Click(object sender, EventArgs e)
        {
            ImportProfile(true);
        }

        private void btnAddLastprofil_Click(object sender, EventArgs e)
        {
            ImportProfile(false);
        }

        private void btnImportierteProfile_Click(object sender, EventArgs e)
        {
            // A cancelled or rejected selection returns without touching the group or any file.
            if (!VerbrauchPresenter.StartImportSelectionDlg(_verbraucherGrup.ImportedLastprofil.Id, _verbraucherGrup.ImportedLastprofil.TotalConsumption))
            {
                return;
            }

            Consumption2Calc konvertierteLasten = VerbrauchPresenter.ValuesFromImportSelection();
            XElement xEle = ConsumptionXmlSerializer.Consumption2CalcToXml(konvertierteLasten);
            // The converted selection is written to the level's import path before the group takes
            // it over.
            xEle.Save(GetVerbrauchPath(VerbrauchArt.import));

            _verbraucherGrup.ImportedLastprofil = konvertierteLasten;

            RefreshPage();
            EnableButtons();
            CheckBoxChanged(this, new EventArgs());
            ErrorController.Instance.CollectErrorsAndSend();
        }

        private void DeleteImported(object sender, EventArgs e)
        {
            // The three delete handlers update the buttons and notify listeners even when the user
            // declined the deletion.
            DeleteVerbraucherGruppe(_verbraucherGrup, _verbraucherGrup.ImportedLastprofil.Values, VerbrauchArt.import);
            EnableButtons();
            CheckBoxChanged(this, new EventArgs());
        }

        private void DeleteProfil(object sender, EventArgs e)
        {
            DeleteVerbraucherGruppe(_verbraucherGrup, _verbraucherGrup.Lastprofil, VerbrauchArt.profil);
            EnableButtons();
            CheckBoxChanged(this, new EventArgs());
        }

        private void DeleteEiz(object sender, EventArgs e)
        {
            DeleteVerbraucherGruppe(_verbraucherGrup, _verbraucherGrup.Einzelverbraucher, VerbrauchArt.einzel);
            EnableButtons();
            CheckBoxChanged(this, new EventArgs());
        }

        /// <summary>
        /// Tool Strip Menü: Chart in Zwischenablage kopieren
        /// </summary>
        private void chartToClipBoard(object sender, EventArgs e)
        {
            // Copies only when the context menu was opened on a chart.
            if (!(cmsDiagram.SourceControl is Chart))
                return;

            using (var stream = new MemoryStream())
            {
                // The chart is rendered as a BMP into memory, loaded as a Bitmap and placed on the
                // clipboard; the stream and the bitmap are disposed when their using blocks end.
                chartMain.SaveImage(stream, ChartImageFormat.Bmp);
                using (var bitmap = new Bitmap(stream))
                {
                    Clipboard.SetImage(bitmap);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                // The components container owns the chart's context menu.
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Grid layout: column 2 holds the colour swatches, 3 the names, 5 the kWh values, 6 the
        /// units, 8 the add/import buttons and 9 the delete buttons; rows 0 to 2 are import,
        /// profile and single consumers, row 3 holds the diagram link and row 5 holds the chart,
        /// spanning 11 columns. The swatch colours set here are replaced by the palette in
        /// UpdatePage.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            var resources = new ComponentResourceManager(typeof(ucLastabwurf));
            var chartArea1 = new ChartArea();
            var legend1 = new Legend();
            var series1 = new Series();
            tableLayoutPanelMain = new TableLayoutPanel();
            lblImport = new Label();
            lblEnergieImport = new Label();
            btnImportierteProfile = new Button();
            lblLastprofil = new Label();
            lbEnergieProfil = new Label();
            lbEnergieEinzelverbraucher = new Label();
            lblEinzelverbraucher = new Label();
            btnAddLastprofil = new Button();
            btnAddEinzel = new Button();
            linklblDiagramm = new LinkLabel();
            btnDeleteEinzelverbrauch = new Button();
            btnDeleteProfil = new Button();
            btnDeleteImport = new Button();
            chartMain = new Chart();
            cmsDiagram = new ContextMenuStrip(components);
            copyToClipboardToolStripMenuItem = new ToolStripMenuItem();
            panelLastprofil = new Panel();
            panelEinzelVerbraucher = new Panel();
            panelImport = new Panel();
            lblEinheitImport = new Label();
            lblEinheitProfil = new Label();
            lblEinheitEinzel = new Label();
            tableLayoutPanelMain.SuspendLayout();
            ((ISupportInitialize)chartMain).BeginInit();
            cmsDiagram.SuspendLayout();
            SuspendLayout();
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(tableLayoutPanelMain, "tableLayoutPanelMain");
            tableLayoutPanelMain.Controls.Add(lblImport, 3, 0);
            tableLayoutPanelMain.Controls.Add(lblEnergieImport, 5, 0);
            tableLayoutPanelMain.Controls.Add(btnImportierteProfile, 8, 0);
            tableLayoutPanelMain.Controls.Add(lblLastprofil, 3, 1);
            tableLayoutPanelMain.Controls.Add(lbEnergieProfil, 5, 1);
            tableLayoutPanelMain.Controls.Add(lbEnergieEinzelverbraucher, 5, 2);
            tableLayoutPanelMain.Controls.Add(lblEinzelverbraucher, 3, 2);
            tableLayoutPanelMain.Controls.Add(btnAddLastprofil, 8, 1);
            tableLayoutPanelMain.Controls.Add(btnAddEinzel, 8, 2);
            tableLayoutPanelMain.Controls.Add(linklblDiagramm, 3, 3);
            tableLayoutPanelMain.Controls.Add(btnDeleteEinzelverbrauch, 9, 2);
            tableLayoutPanelMain.Controls.Add(btnDeleteProfil, 9, 1);
            tableLayoutPanelMain.Controls.Add(btnDeleteImport, 9, 0);
            tableLayoutPanelMain.Controls.Add(chartMain, 0, 5);
            tableLayoutPanelMain.Controls.Add(panelLastprofil, 2, 1);
            tableLayoutPanelMain.Controls.Add(panelEinzelVerbraucher, 2, 2);
            tableLayoutPanelMain.Controls.Add(panelImport, 2, 0);
            tableLayoutPanelMain.Controls.Add(lblEinheitImport, 6, 0);
            tableLayoutPanelMain.Controls.Add(lblEinheitProfil, 6, 1);
            tableLayoutPanelMain.Controls.Add(lblEinheitEinzel, 6, 2);
            tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // lblImport
            // 
            resources.ApplyResources(lblImport, "lblImport");
            lblImport.Name = "lblImport";
            // 
            // lblEnergieImport
            // 
            resources.ApplyResources(lblEnergieImport, "lblEnergieImport");
            lblEnergieImport.ForeColor = SystemColors.ControlDarkDark;
            lblEnergieImport.Name = "lblEnergieImport";
            // 
            // btnImportierteProfile
            // 
            resources.ApplyResources(btnImportierteProfile, "btnImportierteProfile");
            btnImportierteProfile.Image = Images.chart_line;
            btnImportierteProfile.Name = "btnImportierteProfile";
            btnImportierteProfile.UseVisualStyleBackColor = true;
            btnImportierteProfile.Click += btnImportierteProfile_Click;
            // 
            // lblLastprofil
            // 
            resources.ApplyResources(lblLastprofil, "lblLastprofil");
            lblLastprofil.Name = "lblLastprofil";
            // 
            // lbEnergieProfil
            // 
            resources.ApplyResources(lbEnergieProfil, "lbEnergieProfil");
            lbEnergieProfil.ForeColor = SystemColors.ControlDarkDark;
            lbEnergieProfil.Name = "lbEnergieProfil";
            // 
            // lbEnergieEinzelverbraucher
            // 
            resources.ApplyResources(lbEnergieEinzelverbraucher, "lbEnergieEinzelverbraucher");
            lbEnergieEinzelverbraucher.ForeColor = SystemColors.ControlDarkDark;
            lbEnergieEinzelverbraucher.Name = "lbEnergieEinzelverbraucher";
            // 
            // lblEinzelverbraucher
            // 
            resources.ApplyResources(lblEinzelverbraucher, "lblEinzelverbraucher");
            lblEinzelverbraucher.Name = "lblEinzelverbraucher";
            // 
            // btnAddLastprofil
            // 
            resources.ApplyResources(btnAddLastprofil, "btnAddLastprofil");
            btnAddLastprofil.Image = Images.chart_line;
            btnAddLastprofil.Name = "btnAddLastprofil";
            btnAddLastprofil.UseVisualStyleBackColor = true;
            btnAddLastprofil.Click += btnAddLastprofil_Click;
            // 
            // btnAddEinzel
            // 
            resources.ApplyResources(btnAddEinzel, "btnAddEinzel");
            btnAddEinzel.Image = Images.database_add;
            btnAddEinzel.Name = "btnAddEinzel";
            btnAddEinzel.UseVisualStyleBackColor = true;
            btnAddEinzel.Click += btnAddEinzel_Click;
            // 
            // linklblDiagramm
            // 
            resources.ApplyResources(linklblDiagramm, "linklblDiagramm");
            linklblDiagramm.LinkColor = Color.Blue;
            linklblDiagramm.Name = "linklblDiagramm";
            linklblDiagramm.TabStop = true;
            linklblDiagramm.VisitedLinkColor = Color.Blue;
            linklblDiagramm.Click += linklblDiagramm_LinkClicked;
            // 
            // btnDeleteEinzelverbrauch
            // 
            btnDeleteEinzelverbrauch.Image = Images.loeschen;
            resources.ApplyResources(btnDeleteEinzelverbrauch, "btnDeleteEinzelverbrauch");
            btnDeleteEinzelverbrauch.Name = "btnDeleteEinzelverbrauch";
            btnDeleteEinzelverbrauch.UseVisualStyleBackColor = true;
            btnDeleteEinzelverbrauch.Click += DeleteEiz;
            // 
            // btnDeleteProfil
            // 
            btnDeleteProfil.Image = Images.loeschen;
            resources.ApplyResources(btnDeleteProfil, "btnDeleteProfil");
            btnDeleteProfil.Name = "btnDeleteProfil";
            btnDeleteProfil.UseVisualStyleBackColor = true;
            btnDeleteProfil.Click += DeleteProfil;
            // 
            // btnDeleteImport
            // 
            btnDeleteImport.Image = Images.loeschen;
            resources.ApplyResources(btnDeleteImport, "btnDeleteImport");
            btnDeleteImport.Name = "btnDeleteImport";
            btnDeleteImport.UseVisualStyleBackColor = true;
            btnDeleteImport.Click += DeleteImported;
            // 
            // chartMain
            // 
            chartArea1.Name = "ChartArea1";
            chartMain.ChartAreas.Add(chartArea1);
            tableLayoutPanelMain.SetColumnSpan(chartMain, 11);
            chartMain.ContextMenuStrip = cmsDiagram;
            resources.ApplyResources(chartMain, "chartMain");
            legend1.Alignment = StringAlignment.Center;
            legend1.Docking = Docking.Bottom;
            legend1.Name = "Legend1";
            chartMain.Legends.Add(legend1);
            chartMain.Name = "chartMain";
            series1.ChartArea = "ChartArea1";
            series1.ChartType = SeriesChartType.StackedColumn;
            series1.Legend = "Legend1";
            series1.Name = "Series1";
            chartMain.Series.Add(series1);
            // 
            // cmsDiagram
            // 
            cmsDiagram.Items.AddRange(new ToolStripItem[] {copyToClipboardToolStripMenuItem});
            cmsDiagram.Name = "cmsDiagram";
            resources.ApplyResources(cmsDiagram, "cmsDiagram");
            // 
            // copyToClipboardToolStripMenuItem
            // 
            resources.ApplyResources(copyToClipboardToolStripMenuItem, "copyToClipboardToolStripMenuItem");
            copyToClipboardToolStripMenuItem.Name = "copyToClipboardToolStripMenuItem";
            copyToClipboardToolStripMenuItem.Click += chartToClipBoard;
            // 
            // panelLastprofil
            // 
            panelLastprofil.BackColor = Color.SlateGray;
            resources.ApplyResources(panelLastprofil, "panelLastprofil");
            panelLastprofil.Name = "panelLastprofil";
            // 
            // panelEinzelVerbraucher
            // 
            panelEinzelVerbraucher.BackColor = Color.DimGray;
            resources.ApplyResources(panelEinzelVerbraucher, "panelEinzelVerbraucher");
            panelEinzelVerbraucher.Name = "panelEinzelVerbraucher";
            // 
            // panelImport
            // 
            panelImport.BackColor = Color.CornflowerBlue;
            resources.ApplyResources(panelImport, "panelImport");
            panelImport.Name = "panelImport";
            // 
            // lblEinheitImport
            // 
            resources.ApplyResources(lblEinheitImport, "lblEinheitImport");
            lblEinheitImport.ForeColor = SystemColors.ControlDarkDark;
            lblEinheitImport.Name = "lblEinheitImport";
            // 
            // lblEinheitProfil
            // 
            resources.ApplyResources(lblEinheitProfil, "lblEinheitProfil");
            lblEinheitProfil.ForeColor = SystemColors.ControlDarkDark;
            lblEinheitProfil.Name = "lblEinheitProfil";
            // 
            // lblEinheitEinzel
            // 
            resources.ApplyResources(lblEinheitEinzel, "lblEinheitEinzel");
            lblEinheitEinzel.ForeColor = SystemColors.ControlDarkDark;
            lblEinheitEinzel.Name = "lblEinheitEinzel";
            // 
            // ucLastabwurf
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(tableLayoutPanelMain);
            Name = "ucLastabwurf";
            tableLayoutPanelMain.ResumeLayout(false);
            tableLayoutPanelMain.PerformLayout();
            ((ISupportInitialize)chartMain).EndInit();
            cmsDiagram.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
