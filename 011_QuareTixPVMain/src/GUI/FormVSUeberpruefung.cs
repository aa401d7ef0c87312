/*
 * Shows the wiring check results for a PV plant as a three-level tree (module-area group,
 * inverter, MPP tracker), with a detail panel for the selected node. The constructor builds the
 * tree once from the interconnection list. When a node is selected, AfterSelect shows the panel
 * for that node's level and fills it from the node's Tag. Area data always comes from the shared
 * _moduleAreaList, narrowed to the IDs connected to each system, inverter or tracker. Chart images
 * and the tracker control are replaced on every selection, and the replaced objects are disposed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.ProgramConfiguration;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    public class FormVSUeberpruefung : Form
    {
        /// <summary>
        /// Full area list from the constructor; methods narrow it with AreaList(ids) or Area(id)
        /// each time instead of caching per-node subsets.
        /// </summary>
        readonly PvField.ModuleAreaList _moduleAreaList;

        private IContainer components = null;
        private TableLayoutPanel _tableLayoutMain;
        private Panel _panelButtons;
        private Button btnOk;
        private Panel _middleLevelPanel;
        private TableLayoutPanel _tableLayoutInverter;
        private Label _labelElectricity;
        private Label _labelDimensioningFactor;
        private TableLayoutPanel _tableLayoutMpp;
        private Label _labelMpp1;
        private PictureBox _pictureBoxMpp;
        private Label _labelMpp2;
        private Label _labelMpp3;
        private Label _labelGeneratorPower;
        private Label _labelApparentPower;
        private PictureBox _pictureBoxElectricity;
        private PictureBox _pictureBoxDimensioningFactor;
        private Label _labelP_Mod;
        private Label _labelSnWr;
        private Panel _panelABlackRedGreen_Gray;
        private Panel _panelABlackRedGreen_Red;
        private Label _labelLegend1;
        private Label _labelLegend2;
        private Panel _panelABlackRedGreen_Orange;
        private Label _labelLegend3;
        private Label _labelLegend4;
        private Panel _panelABlackRedGreen_Green;
        private Button _buttonHelp;
        private Label _textPac;
        private Label _labelPac_Wr;
        private SplitContainer _splitContainer;
        private UltraTree _treeWithAreaAndInverter;
        private Panel _topLevelPanel;
        private Panel _panelLowestLevel;
        private Label _labelPs_0;
        private Label _labelTxt010;
        private Label _labelTopLevel2;
        private Label _labelTopLevel1;

        #region Konstruktor

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="input"></param>
        /// <param name="selId">selected wechselrichter</param>
        /// <param name="areaListe"></param>
        public FormVSUeberpruefung(Inverter.VerschaltungsListe input, Guid selId, PvField.ModuleAreaList areaListe)
        {
            // Must run first, since the following lines and LoadTree use controls it creates.
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            _topLevelPanel.BackColor = ColorsPV.Instance.BackGround;
            _middleLevelPanel.BackColor = ColorsPV.Instance.BackGround;
            _panelLowestLevel.BackColor = ColorsPV.Instance.BackGround;
            // Assigned before LoadTree because LoadTree reads this list for every node it builds.
            _moduleAreaList = areaListe;
            LoadTree(input, selId);
        }
        #endregion

        #region Events, Button, Control

        private void buttonHelp_Click(object sender, EventArgs e)
        {
            new ConfigController().ShowHelp(HelpIDs.WerteDerVerschaltung);
        }

        /// <summary>
        /// F1 - Hilfe
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="hlpEvent"></param>
        private void InverterCheckForm_HelpRequested(object sender, HelpEventArgs hlpEvent)
        {
            new ConfigController().ShowHelp(HelpIDs.WerteDerVerschaltung);
        }

        #endregion

        #region Validation

        /// <summary>
        /// Fills the inverter panel labels: an AC active power caption with the grid's
        /// Verschiebefaktor rounded to one decimal, the inverter's apparent and active power, and
        /// the generator power of the modules wired to this inverter, counting only its connected
        /// areas.
        /// </summary>
        private void ValidierungWR(WrObj wrObj)
        {
            ModuleAreaList moduleAreaList = _moduleAreaList.AreaList(wrObj.ConnectedModulAreaIDs);

            _textPac.Text = string.Format(Resources.RS_ACWirkleistung, ModelClass.Instance.ACNetz.Verschiebefaktor.Value.Round(1));
            _labelSnWr.Text = wrObj.Inverter.Scheinleistung.ToString();
            _labelPac_Wr.Text = wrObj.Inverter.Wirkleistung.Round(2).ToString();
            _labelP_Mod.Text = moduleAreaList.GeneratorLeistung(wrObj.VerschalteteModuleProModulfeld).Round(2).ToString();
        }

        #endregion

        #region treeView

        /// <summary>
        /// Add alle Modulfelder und die zugehörigen Wechselrichter
        /// </summary>
        /// <param name="data"></param>
        /// <param name="aktMppGuid"></param>
        void LoadTree(IEnumerable<PvSystem> data, Guid aktMppGuid)
        {
            // Clearing removes the sample nodes that InitializeComponent adds, as well as any
            // earlier content.
            _treeWithAreaAndInverter.Nodes.Clear();
            _treeWithAreaAndInverter.Override.SelectionType = SelectType.Default;

            foreach (PvSystem pvSystem in data)
            {
                // Sets solid, transparent node borders and 20-pixel rows on the tree, replacing
                // the designer's 14-pixel item height.
                _treeWithAreaAndInverter.Override.BorderStyleNode = UIElementBorderStyle.Solid;
                _treeWithAreaAndInverter.Override.NodeAppearance.BorderColor = Color.Transparent;
                _treeWithAreaAndInverter.Override.ItemHeight = 20;
                PvSystem system = pvSystem;

                // The same Guid is also compared with WrGuid and MppTrackerId below, so one id can
                // preselect a node on any level.
                bool isSel = system.ConnectedModulAreaIDs.Contains(aktMppGuid);

                ModuleAreaList areaList = _moduleAreaList.AreaList(system.ConnectedModulAreaIDs);
                // Area nodes can only be green or red; unlike the lower levels, there is no orange
                // state here.
                bool isGreen = areaList.IsEqual(system.Modulanzahl);
                string bez = areaList.Bezeichnung;

                // The key is the first connected area ID, so an empty ID list makes the [0] index
                // fail.
                UltraTreeNode areaNode = _treeWithAreaAndInverter.Nodes.Add(
                    system.ConnectedModulAreaIDs[0].ToString(), bez);

                // The column sets "AreaSet", "WatchSet" and "MppSet" are looked up by key and must
                // exist in the tree's column settings.
                areaNode.Override.ColumnSet = _treeWithAreaAndInverter.ColumnSettings.ColumnSets["AreaSet"];
                areaNode.Cells[0].Value = bez;
                areaNode.Expanded = true;
                areaNode.Cells[0].Appearance.Image = isGreen ? Images.GruenerHaken : Images.RotesX;
                // The Tag type per level (PvSystem, WrObj, MPPTracker) is what _trvVs_AfterSelect
                // casts back to, so it must match the level.
                areaNode.Tag = system;
                areaNode.Selected = isSel;

                foreach (WrObj wrObj in system)
                {
                    var wrValidationResult = new ValidationWr(wrObj, _moduleAreaList.AreaList(wrObj.ConnectedModulAreaIDs));

                    UltraTreeNode wrNode = areaNode.Nodes.Add(wrObj.WrGuid.ToString(), wrObj.Inverter.Name);

                    wrNode.Override.ColumnSet = _treeWithAreaAndInverter.ColumnSettings.ColumnSets["WatchSet"];
                    wrNode.Cells[0].Value = wrObj.Inverter.Name;
                    // Green is tested first and wins over orange; anything neither green nor
                    // orange gets the red X.
                    wrNode.Cells[0].Appearance.Image = wrValidationResult.IsWrGreen() ? 
                        Images.GruenerHaken : 
                        wrValidationResult.IsWrOrange() ? Images.GelberHaken : Images.RotesX;
                    wrNode.Tag = wrObj;
                    wrNode.Expanded = true;
                    wrNode.Selected = (aktMppGuid == wrObj.WrGuid);

                    foreach (MPPTracker mpp in wrObj.MppListe)
                    {
                        var mppPruefResults = new ValidationMppTracker(wrObj, mpp, _moduleAreaList.Area(mpp.ModuleAreaID));

                        // The random key means tracker nodes cannot be found by tracker id; the
                        // tracker is reached through Tag instead.
                        UltraTreeNode mppNode = wrNode.Nodes.Add(Guid.NewGuid().ToString(), mpp.MPPBezeichner);

                        mppNode.Override.ColumnSet = _treeWithAreaAndInverter.ColumnSettings.ColumnSets["MppSet"];
                        mppNode.Cells[0].Value = mpp.MPPBezeichner;
                        mppNode.Cells[0].Appearance.Image = mppPruefResults.IsGreen() ? 
                            Images.GruenerHaken : mppPruefResults.IsOrange() ? Images.GelberHaken : Images.RotesX;
                        mppNode.Tag = mpp;
                        mppNode.Expanded = true;
                        mppNode.Selected = mpp.MppTrackerId == aktMppGuid;
                    }
                }
            }
            // Called once all nodes exist, so the sizing covers the complete tree.
            GuiConfig.SizeUltraTree(_treeWithAreaAndInverter);
        }

        #endregion

        #region Dimensionierungsfaktor

        private void buildDimensioningFactorPicture(WrObj wrObj)
        {
            // Renders the chart at the picture box's current pixel size, so a later resize does
            // not redraw it.
            Image image = new InverterValidation(wrObj, _moduleAreaList.AreaList(wrObj.ConnectedModulAreaIDs)).PaintDimensionierungsfaktor(_pictureBoxDimensioningFactor.Width, _pictureBoxDimensioningFactor.Height, false);

            // The old image is disposed only after the box shows the new one, and only if they
            // differ, so the box never displays a disposed image.
            Image oldImage = _pictureBoxDimensioningFactor.Image;
            _pictureBoxDimensioningFactor.Image = image;
            if (oldImage != null && !ReferenceEquals(oldImage, image))
                oldImage.Dispose();
        }

        /// <summary>
        /// Colours the legend swatches to match the green, yellow and red states in the charts.
        /// </summary>
        void ControlColorsStatus()
        {
            _panelABlackRedGreen_Green.BackColor = ColorsPV.Instance.GreenFillColor;
            _panelABlackRedGreen_Orange.BackColor = ColorsPV.Instance.YellowFillColor;
            _panelABlackRedGreen_Red.BackColor = ColorsPV.Instance.RedFillColor;
            _panelABlackRedGreen_Gray.BackColor = ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;
        }

        #endregion

        #region Electricity Strom

        /// <summary>
        /// Follows the same replace-then-dispose pattern as buildDimensioningFactorPicture, this
        /// time for the current chart.
        /// </summary>
        private void ValidierungStrom(WrObj wrObj)
        {
            ModuleAreaList moduleAreaList = _moduleAreaList.AreaList(wrObj.ConnectedModulAreaIDs);
            InverterValidation i = new InverterValidation(wrObj, moduleAreaList);
            Image oldImage = _pictureBoxElectricity.Image;
            _pictureBoxElectricity.Image = i.PaintStrom(_pictureBoxElectricity.Width, _pictureBoxElectricity.Height, false);
            if (oldImage != null && !ReferenceEquals(oldImage, _pictureBoxElectricity.Image))
                oldImage.Dispose();
        }

        #endregion

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Shows the panel for the selected node's level; levels 0 to 2 match the nesting created
        /// in LoadTree.
        /// </summary>
        private void _trvVs_AfterSelect(object sender, SelectEventArgs e)
        {
            // With nothing selected, the panels keep their previous visibility and content.
            if (_treeWithAreaAndInverter.SelectedNodes.Count == 0)
                return;
            UltraTreeNode node = _treeWithAreaAndInverter.SelectedNodes[0];
            var isModuleAreaLayer = node.Level == 0;
            var isInverterLayer = node.Level == 1;
            var isMppLayer = node.Level == 2;

            _topLevelPanel.Visible = isModuleAreaLayer;
            _middleLevelPanel.Visible = isInverterLayer;
            _panelLowestLevel.Visible = isMppLayer;

            if (isModuleAreaLayer)
                SetPanelModuleAreaLevel(node.Tag as Inverter.PvSystem);
            if (isInverterLayer)
                SetPanelInverterLevel(node.Tag as WrObj);
            if (isMppLayer)
            {
                // A tracker node's parent is always the inverter node, whose Tag is the WrObj.
                WrObj wrObj = node.Parent.Tag as WrObj;
                var wrWrapper = wrObj.Inverter;
                Inverter.MPPTracker mpp = node.Tag as Inverter.MPPTracker;
                PvField.ModuleArea moduleArea = _moduleAreaList.Area(mpp.ModuleAreaID);
                // node.Index selects the wrapper. This relies on tracker nodes having been added
                // in MppListe order, so MppListe and MppWrapperListe must stay aligned position by
                // position.
                MppPruefungDTO par = new MppPruefungDTO
                {
                    MppWrapper = wrWrapper.MppWrapperListe[node.Index],
                    Mpp = mpp,
                    MaxDcCurrent = wrWrapper.MppWrapperListe[node.Index].MaxCurrent,
                    MaxDcPower = wrWrapper.MaxDcPower,
                    MaxDcVoltage = wrWrapper.MaxInputVoltageDc,
                    ULeer = GenerateGrenze.Mpp(wrObj, mpp, moduleArea).ULeer() * mpp.NumberInSeries,
                    Modul = moduleArea.Modul,
                    area = moduleArea,
                    OneMpp = wrObj.MppListe.Count == 1
                };
                setMpp_PruefungControl(par);
            }
        }


        private void setMpp_PruefungControl(MppPruefungDTO a)
        {
            // The previous tracker control is removed before a new one is added, so only the
            // current tracker is shown. The removed control is disposed here.
            List<Control> oldControls = _panelLowestLevel.Controls.Cast<Control>().ToList();
            _panelLowestLevel.Controls.Clear();
            foreach (Control oldControl in oldControls)
                oldControl.Dispose();
            // A new control is built for each selection, so it always reflects the DTO of the
            // current tracker node.
            PruefungMPP m = new PruefungMPP(a);
            _panelLowestLevel.Controls.Add(m);
        }

        /// <summary>
        /// Each chart method builds its own InverterValidation from the same WrObj, so the two
        /// charts are computed independently.
        /// </summary>
        private void SetPanelInverterLevel(WrObj wrObj)
        {
            ValidierungStrom(wrObj);
            buildDimensioningFactorPicture(wrObj);
            ValidierungWR(wrObj);
            ControlColorsStatus();
        }

        /// <summary>
        /// Uses the same IsEqual test as the tree icon, so the text colour agrees with the green
        /// check or red X on the area node.
        /// </summary>
        private void SetPanelModuleAreaLevel(PvSystem a)
        {
            ModuleAreaList moduleAreaList = _moduleAreaList.AreaList(a.ConnectedModulAreaIDs);

            bool isgreen = moduleAreaList.IsEqual(a.Modulanzahl);
            _labelTxt010.ForeColor = isgreen ? ColorsPV.Instance.GreenFont : ColorsPV.Instance.RedFont;
            // The message combines the system's Modulanzahl with the generator power text for the
            // modules wired per area.
            _labelTxt010.Text = string.Format(Resources.VV9ÜBR_Anzahl_WR_F0__N, a.Modulanzahl, moduleAreaList.GeneratorleistungText(a.VerschalteteModuleProModulfeld));
            _labelPs_0.Text = moduleAreaList.ModulAnzahl.ToString();
        }

        /// <summary>
        /// Keeps the OK button centred horizontally, e.g. a width of 600 and a button width of 80
        /// give Left 260; Width includes the window frame.
        /// </summary>
        private void FormVSUeberpruefung_Resize(object sender, EventArgs e)
        {
            btnOk.Left = Width / 2 - btnOk.Width / 2;
        }

        /// <summary>
        /// Disposes the designer container, then the base class, which also disposes the child
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer-generated layout. The sample tree nodes here are replaced by LoadTree. It also
        /// wires AfterSelect, HelpRequested, Resize and both button clicks; the OK button's click
        /// goes to buttonCancel_Click, which closes the form.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FormVSUeberpruefung));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            UltraTreeColumnSet ultraTreeColumnSet1 = new UltraTreeColumnSet();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            UltraTreeNodeColumn ultraTreeNodeColumn1 = new UltraTreeNodeColumn();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            UltraTreeColumnSet ultraTreeColumnSet2 = new UltraTreeColumnSet();
            UltraTreeNode ultraTreeNode1 = new UltraTreeNode();
            UltraTreeNode ultraTreeNode2 = new UltraTreeNode();
            Override _override1 = new Override();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            this._tableLayoutInverter = new TableLayoutPanel();
            this._pictureBoxDimensioningFactor = new PictureBox();
            this._pictureBoxElectricity = new PictureBox();
            this._labelElectricity = new Label();
            this._labelDimensioningFactor = new Label();
            this._labelGeneratorPower = new Label();
            this._labelApparentPower = new Label();
            this._labelP_Mod = new Label();
            this._labelSnWr = new Label();
            this._panelABlackRedGreen_Gray = new Panel();
            this._panelABlackRedGreen_Red = new Panel();
            this._labelLegend1 = new Label();
            this._labelLegend2 = new Label();
            this._panelABlackRedGreen_Orange = new Panel();
            this._labelLegend3 = new Label();
            this._labelLegend4 = new Label();
            this._panelABlackRedGreen_Green = new Panel();
            this._textPac = new Label();
            this._labelPac_Wr = new Label();
            this._tableLayoutMain = new TableLayoutPanel();
            this._splitContainer = new SplitContainer();
            this._treeWithAreaAndInverter = new UltraTree();
            this._middleLevelPanel = new Panel();
            this._panelLowestLevel = new Panel();
            this._topLevelPanel = new Panel();
            this._labelTopLevel1 = new Label();
            this._labelPs_0 = new Label();
            this._labelTxt010 = new Label();
            this._labelTopLevel2 = new Label();
            this._panelButtons = new Panel();
            this._buttonHelp = new Button();
            this.btnOk = new Button();
            this._tableLayoutMpp = new TableLayoutPanel();
            this._labelMpp1 = new Label();
            this._pictureBoxMpp = new PictureBox();
            this._labelMpp2 = new Label();
            this._labelMpp3 = new Label();
            this._tableLayoutInverter.SuspendLayout();
            ((ISupportInitialize)(this._pictureBoxDimensioningFactor)).BeginInit();
            ((ISupportInitialize)(this._pictureBoxElectricity)).BeginInit();
            this._panelABlackRedGreen_Gray.SuspendLayout();
            this._tableLayoutMain.SuspendLayout();
            ((ISupportInitialize)(this._splitContainer)).BeginInit();
            this._splitContainer.Panel1.SuspendLayout();
            this._splitContainer.Panel2.SuspendLayout();
            this._splitContainer.SuspendLayout();
            ((ISupportInitialize)(this._treeWithAreaAndInverter)).BeginInit();
            this._middleLevelPanel.SuspendLayout();
            this._topLevelPanel.SuspendLayout();
            this._panelButtons.SuspendLayout();
            this._tableLayoutMpp.SuspendLayout();
            ((ISupportInitialize)(this._pictureBoxMpp)).BeginInit();
            this.SuspendLayout();
            // 
            // _tableLayoutInverter
            // 
            resources.ApplyResources(this._tableLayoutInverter, "_tableLayoutInverter");
            this._tableLayoutInverter.Controls.Add(this._pictureBoxDimensioningFactor, 2, 2);
            this._tableLayoutInverter.Controls.Add(this._pictureBoxElectricity, 2, 0);
            this._tableLayoutInverter.Controls.Add(this._labelElectricity, 1, 0);
            this._tableLayoutInverter.Controls.Add(this._labelDimensioningFactor, 1, 2);
            this._tableLayoutInverter.Controls.Add(this._labelGeneratorPower, 1, 3);
            this._tableLayoutInverter.Controls.Add(this._labelApparentPower, 1, 4);
            this._tableLayoutInverter.Controls.Add(this._labelP_Mod, 2, 3);
            this._tableLayoutInverter.Controls.Add(this._labelSnWr, 2, 4);
            this._tableLayoutInverter.Controls.Add(this._panelABlackRedGreen_Gray, 2, 6);
            this._tableLayoutInverter.Controls.Add(this._textPac, 1, 5);
            this._tableLayoutInverter.Controls.Add(this._labelPac_Wr, 2, 5);
            this._tableLayoutInverter.Name = "_tableLayoutInverter";
            // 
            // _pictureBoxDimensioningFactor
            // 
            resources.ApplyResources(this._pictureBoxDimensioningFactor, "_pictureBoxDimensioningFactor");
            this._pictureBoxDimensioningFactor.Name = "_pictureBoxDimensioningFactor";
            this._pictureBoxDimensioningFactor.TabStop = false;
            // 
            // _pictureBoxElectricity
            // 
            resources.ApplyResources(this._pictureBoxElectricity, "_pictureBoxElectricity");
            this._pictureBoxElectricity.Name = "_pictureBoxElectricity";
            this._pictureBoxElectricity.TabStop = false;
            // 
            // _labelElectricity
            // 
            resources.ApplyResources(this._labelElectricity, "_labelElectricity");
            this._labelElectricity.Name = "_labelElectricity";
            // 
            // _labelDimensioningFactor
            // 
            resources.ApplyResources(this._labelDimensioningFactor, "_labelDimensioningFactor");
            this._labelDimensioningFactor.Name = "_labelDimensioningFactor";
            // 
            // _labelGeneratorPower
            // 
            resources.ApplyResources(this._labelGeneratorPower, "_labelGeneratorPower");
            this._labelGeneratorPower.Name = "_labelGeneratorPower";
            // 
            // _labelApparentPower
            // 
            resources.ApplyResources(this._labelApparentPower, "_labelApparentPower");
            this._labelApparentPower.Name = "_labelApparentPower";
            // 
            // _labelP_Mod
            // 
            resources.ApplyResources(this._labelP_Mod, "_labelP_Mod");
            this._labelP_Mod.ForeColor = SystemColors.ControlDarkDark;
            this._labelP_Mod.Name = "_labelP_Mod";
            // 
            // _labelSnWr
            // 
            resources.ApplyResources(this._labelSnWr, "_labelSnWr");
            this._labelSnWr.ForeColor = SystemColors.ControlDarkDark;
            this._labelSnWr.Name = "_labelSnWr";
            // 
            // _panelABlackRedGreen_Gray
            // 
            resources.ApplyResources(this._panelABlackRedGreen_Gray, "_panelABlackRedGreen_Gray");
            this._panelABlackRedGreen_Gray.BackColor = Color.Transparent;
            this._panelABlackRedGreen_Gray.Controls.Add(this._panelABlackRedGreen_Red);
            this._panelABlackRedGreen_Gray.Controls.Add(this._labelLegend1);
            this._panelABlackRedGreen_Gray.Controls.Add(this._labelLegend2);
            this._panelABlackRedGreen_Gray.Controls.Add(this._panelABlackRedGreen_Orange);
            this._panelABlackRedGreen_Gray.Controls.Add(this._labelLegend3);
            this._panelABlackRedGreen_Gray.Controls.Add(this._labelLegend4);
            this._panelABlackRedGreen_Gray.Controls.Add(this._panelABlackRedGreen_Green);
            this._panelABlackRedGreen_Gray.Name = "_panelABlackRedGreen_Gray";
            // 
            // _panelABlackRedGreen_Red
            // 
            resources.ApplyResources(this._panelABlackRedGreen_Red, "_panelABlackRedGreen_Red");
            this._panelABlackRedGreen_Red.Name = "_panelABlackRedGreen_Red";
            // 
            // _labelLegend1
            // 
            resources.ApplyResources(this._labelLegend1, "_labelLegend1");
            this._labelLegend1.ForeColor = SystemColors.ControlDarkDark;
            this._labelLegend1.Name = "_labelLegend1";
            // 
            // _labelLegend2
            // 
            resources.ApplyResources(this._labelLegend2, "_labelLegend2");
            this._labelLegend2.ForeColor = SystemColors.ControlDarkDark;
            this._labelLegend2.Name = "_labelLegend2";
            // 
            // _panelABlackRedGreen_Orange
            // 
            resources.ApplyResources(this._panelABlackRedGreen_Orange, "_panelABlackRedGreen_Orange");
            this._panelABlackRedGreen_Orange.Name = "_panelABlackRedGreen_Orange";
            // 
            // _labelLegend3
            // 
            resources.ApplyResources(this._labelLegend3, "_labelLegend3");
            this._labelLegend3.ForeColor = SystemColors.ControlDarkDark;
            this._labelLegend3.Name = "_labelLegend3";
            // 
            // _labelLegend4
            // 
            resources.ApplyResources(this._labelLegend4, "_labelLegend4");
            this._labelLegend4.ForeColor = SystemColors.ControlDarkDark;
            this._labelLegend4.Name = "_labelLegend4";
            // 
            // _panelABlackRedGreen_Green
            // 
            resources.ApplyResources(this._panelABlackRedGreen_Green, "_panelABlackRedGreen_Green");
            this._panelABlackRedGreen_Green.Name = "_panelABlackRedGreen_Green";
            // 
            // _textPac
            // 
            resources.ApplyResources(this._textPac, "_textPac");
            this._textPac.Name = "_textPac";
            // 
            // _labelPac_Wr
            // 
            resources.ApplyResources(this._labelPac_Wr, "_labelPac_Wr");
            this._labelPac_Wr.ForeColor = SystemColors.ControlDarkDark;
            this._labelPac_Wr.Name = "_labelPac_Wr";
            // 
            // _tableLayoutMain
            // 
            this._tableLayoutMain.BackColor = Color.Transparent;
            resources.ApplyResources(this._tableLayoutMain, "_tableLayoutMain");
            this._tableLayoutMain.Controls.Add(this._splitContainer, 0, 0);
            this._tableLayoutMain.Controls.Add(this._panelButtons, 0, 1);
            this._tableLayoutMain.Name = "_tableLayoutMain";
            // 
            // _splitContainer
            // 
            resources.ApplyResources(this._splitContainer, "_splitContainer");
            this._splitContainer.BackColor = SystemColors.Control;
            this._splitContainer.Name = "_splitContainer";
            // 
            // _splitContainer.Panel1
            // 
            this._splitContainer.Panel1.Controls.Add(this._treeWithAreaAndInverter);
            // 
            // _splitContainer.Panel2
            // 
            this._splitContainer.Panel2.Controls.Add(this._middleLevelPanel);
            this._splitContainer.Panel2.Controls.Add(this._panelLowestLevel);
            this._splitContainer.Panel2.Controls.Add(this._topLevelPanel);
            // 
            // _treeWithAreaAndInverter
            // 
            appearance1.ForeColor = Color.Black;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            this._treeWithAreaAndInverter.Appearance = appearance1;
            this._treeWithAreaAndInverter.BorderStyle = UIElementBorderStyle.None;
            this._treeWithAreaAndInverter.ColumnSettings.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None;
            this._treeWithAreaAndInverter.ColumnSettings.AllowLabelSizing = LayoutSizing.None;
            this._treeWithAreaAndInverter.ColumnSettings.AllowSorting = DefaultableBoolean.False;
            this._treeWithAreaAndInverter.ColumnSettings.BorderStyleCell = UIElementBorderStyle.Rounded4Thick;
            this._treeWithAreaAndInverter.ColumnSettings.BorderStyleColumnHeader = UIElementBorderStyle.None;
            appearance2.BackColor = Color.White;
            appearance2.BackColor2 = Color.White;
            appearance2.BorderColor = Color.White;
            appearance2.BorderColor2 = Color.White;
            appearance2.BorderColor3DBase = Color.White;
            appearance2.ForeColor = Color.White;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this._treeWithAreaAndInverter.ColumnSettings.ColumnHeaderAppearance = appearance2;
            ultraTreeColumnSet1.AllowLabelSizing = LayoutSizing.None;
            ultraTreeColumnSet1.AllowLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.None;
            appearance3.BorderColor = Color.Transparent;
            appearance3.ForeColor = Color.Black;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            ultraTreeColumnSet1.CellAppearance = appearance3;
            ultraTreeColumnSet1.ColumnHeaderImageSize = new Size(10, 10);
            appearance4.BackColor = Color.Transparent;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData|";
            ultraTreeNodeColumn1.ActiveCellAppearance = appearance4;
            ultraTreeNodeColumn1.AutoSizeMode = ColumnAutoSizeMode.None;
            ultraTreeNodeColumn1.Key = "NodeColumn";
            ultraTreeNodeColumn1.LayoutInfo.AllowLabelSizing = LayoutSizing.None;
            ultraTreeNodeColumn1.LayoutInfo.LabelPosition = NodeLayoutLabelPosition.None;
            ultraTreeNodeColumn1.LayoutInfo.LabelSpan = 0;
            ultraTreeNodeColumn1.LayoutInfo.PreferredCellSize = new Size(150, 14);
            ultraTreeNodeColumn1.LayoutInfo.SpanX = 0;
            ultraTreeNodeColumn1.LayoutInfo.SpanY = 0;
            ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn1);
            ultraTreeColumnSet1.Key = "NodeColumnSet";
            ultraTreeColumnSet1.LabelPosition = NodeLayoutLabelPosition.None;
            this._treeWithAreaAndInverter.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet1);
            this._treeWithAreaAndInverter.ColumnSettings.HeaderStyle = HeaderStyle.WindowsVista;
            this._treeWithAreaAndInverter.ColumnSettings.LabelPosition = NodeLayoutLabelPosition.None;
            ultraTreeColumnSet2.AllowLabelSizing = LayoutSizing.None;
            ultraTreeColumnSet2.BorderStyleCell = UIElementBorderStyle.None;
            ultraTreeColumnSet2.BorderStyleColumnHeader = UIElementBorderStyle.None;
            ultraTreeColumnSet2.HeaderStyle = HeaderStyle.WindowsVista;
            ultraTreeColumnSet2.ShowSortIndicators = DefaultableBoolean.False;
            this._treeWithAreaAndInverter.ColumnSettings.RootColumnSet = ultraTreeColumnSet2;
            this._treeWithAreaAndInverter.ColumnSettings.ShowBandNodes = ShowBandNodes.Always;
            this._treeWithAreaAndInverter.ColumnSettings.ShowSortIndicators = DefaultableBoolean.False;
            resources.ApplyResources(this._treeWithAreaAndInverter, "_treeWithAreaAndInverter");
            this._treeWithAreaAndInverter.FullRowSelect = true;
            this._treeWithAreaAndInverter.HideExpansionIndicators = HideExpansionIndicators.Never;
            this._treeWithAreaAndInverter.HideSelection = false;
            this._treeWithAreaAndInverter.ImagePadding = 0;
            this._treeWithAreaAndInverter.ImageTransparentColor = Color.Transparent;
            this._treeWithAreaAndInverter.LeftImagesSize = new Size(10, 10);
            this._treeWithAreaAndInverter.Name = "_treeWithAreaAndInverter";
            this._treeWithAreaAndInverter.NodeConnectorColor = SystemColors.ControlDark;
            this._treeWithAreaAndInverter.NodeConnectorStyle = NodeConnectorStyle.Dotted;
            ultraTreeNode1.AllowCellEdit = AllowCellEdit.Disabled;
            ultraTreeNode1.LeftImages.Add("LeftImage");
            resources.ApplyResources(ultraTreeNode2, "ultraTreeNode2");
            ultraTreeNode2.ForceApplyResources = "";
            ultraTreeNode1.Nodes.AddRange(new UltraTreeNode[] {
            ultraTreeNode2});
            resources.ApplyResources(ultraTreeNode1, "ultraTreeNode1");
            ultraTreeNode1.ForceApplyResources = "";
            this._treeWithAreaAndInverter.Nodes.AddRange(new UltraTreeNode[] {
            ultraTreeNode1});
            appearance5.ForeColor = Color.Black;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData|";
            _override1.ActiveNodeAppearance = appearance5;
            _override1.BorderStyleNode = UIElementBorderStyle.None;
            _override1.ItemHeight = 14;
            _override1.LabelEdit = DefaultableBoolean.False;
            _override1.NodeSpacingAfter = 0;
            _override1.NodeSpacingBefore = 0;
            _override1.ReserveCheckBoxSpace = DefaultableBoolean.False;
            _override1.ReserveImageSpace = DefaultableBoolean.False;
            appearance6.ForeColor = Color.Black;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData|";
            _override1.SelectedNodeAppearance = appearance6;
            this._treeWithAreaAndInverter.Override = _override1;
            this._treeWithAreaAndInverter.Scrollable = Scrollbar.ShowIfNeeded;
            this._treeWithAreaAndInverter.ViewStyle = ViewStyle.FreeForm;
            this._treeWithAreaAndInverter.AfterSelect += new AfterNodeSelectEventHandler(this._trvVs_AfterSelect);
            // 
            // _middleLevelPanel
            // 
            this._middleLevelPanel.Controls.Add(this._tableLayoutInverter);
            resources.ApplyResources(this._middleLevelPanel, "_middleLevelPanel");
            this._middleLevelPanel.Name = "_middleLevelPanel";
            // 
            // _panelLowestLevel
            // 
            resources.ApplyResources(this._panelLowestLevel, "_panelLowestLevel");
            this._panelLowestLevel.Name = "_panelLowestLevel";
            // 
            // _topLevelPanel
            // 
            this._topLevelPanel.Controls.Add(this._labelTopLevel1);
            this._topLevelPanel.Controls.Add(this._labelPs_0);
            this._topLevelPanel.Controls.Add(this._labelTxt010);
            this._topLevelPanel.Controls.Add(this._labelTopLevel2);
            resources.ApplyResources(this._topLevelPanel, "_topLevelPanel");
            this._topLevelPanel.Name = "_topLevelPanel";
            // 
            // _labelTopLevel1
            // 
            resources.ApplyResources(this._labelTopLevel1, "_labelTopLevel1");
            this._labelTopLevel1.Name = "_labelTopLevel1";
            // 
            // _labelPs_0
            // 
            resources.ApplyResources(this._labelPs_0, "_labelPs_0");
            this._labelPs_0.ForeColor = SystemColors.ControlDarkDark;
            this._labelPs_0.Name = "_labelPs_0";
            // 
            // _labelTxt010
            // 
            resources.ApplyResources(this._labelTxt010, "_labelTxt010");
            this._labelTxt010.ForeColor = SystemColors.ControlDarkDark;
            this._labelTxt010.Name = "_labelTxt010";
            // 
            // _labelTopLevel2
            // 
            resources.ApplyResources(this._labelTopLevel2, "_labelTopLevel2");
            this._labelTopLevel2.Name = "_labelTopLevel2";
            // 
            // _panelButtons
            // 
            this._panelButtons.Controls.Add(this._buttonHelp);
            this._panelButtons.Controls.Add(this.btnOk);
            resources.ApplyResources(this._panelButtons, "_panelButtons");
            this._panelButtons.Name = "_panelButtons";
            // 
            // _buttonHelp
            // 
            resources.ApplyResources(this._buttonHelp, "_buttonHelp");
            this._buttonHelp.Image = Images.help;
            this._buttonHelp.Name = "_buttonHelp";
            this._buttonHelp.UseVisualStyleBackColor = true;
            this._buttonHelp.Click += new EventHandler(this.buttonHelp_Click);
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.DialogResult = DialogResult.OK;
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new EventHandler(this.buttonCancel_Click);
            // 
            // _tableLayoutMpp
            // 
            resources.ApplyResources(this._tableLayoutMpp, "_tableLayoutMpp");
            this._tableLayoutMpp.Controls.Add(this._labelMpp1, 1, 0);
            this._tableLayoutMpp.Controls.Add(this._pictureBoxMpp, 2, 0);
            this._tableLayoutMpp.Controls.Add(this._labelMpp2, 1, 1);
            this._tableLayoutMpp.Controls.Add(this._labelMpp3, 1, 2);
            this._tableLayoutMpp.Name = "_tableLayoutMpp";
            // 
            // _labelMpp1
            // 
            resources.ApplyResources(this._labelMpp1, "_labelMpp1");
            this._labelMpp1.Name = "_labelMpp1";
            // 
            // _pictureBoxMpp
            // 
            resources.ApplyResources(this._pictureBoxMpp, "_pictureBoxMpp");
            this._pictureBoxMpp.Name = "_pictureBoxMpp";
            this._pictureBoxMpp.TabStop = false;
            // 
            // _labelMpp2
            // 
            resources.ApplyResources(this._labelMpp2, "_labelMpp2");
            this._labelMpp2.Name = "_labelMpp2";
            // 
            // _labelMpp3
            // 
            resources.ApplyResources(this._labelMpp3, "_labelMpp3");
            this._labelMpp3.Name = "_labelMpp3";
            // 
            // FormVSUeberpruefung
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this._tableLayoutMain);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormVSUeberpruefung";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.HelpRequested += new HelpEventHandler(this.InverterCheckForm_HelpRequested);
            this.Resize += new EventHandler(this.FormVSUeberpruefung_Resize);
            this._tableLayoutInverter.ResumeLayout(false);
            this._tableLayoutInverter.PerformLayout();
            ((ISupportInitialize)(this._pictureBoxDimensioningFactor)).EndInit();
            ((ISupportInitialize)(this._pictureBoxElectricity)).EndInit();
            this._panelABlackRedGreen_Gray.ResumeLayout(false);
            this._panelABlackRedGreen_Gray.PerformLayout();
            this._tableLayoutMain.ResumeLayout(false);
            this._splitContainer.Panel1.ResumeLayout(false);
            this._splitContainer.Panel2.ResumeLayout(false);
            ((ISupportInitialize)(this._splitContainer)).EndInit();
            this._splitContainer.ResumeLayout(false);
            ((ISupportInitialize)(this._treeWithAreaAndInverter)).EndInit();
            this._middleLevelPanel.ResumeLayout(false);
            this._topLevelPanel.ResumeLayout(false);
            this._topLevelPanel.PerformLayout();
            this._panelButtons.ResumeLayout(false);
            this._tableLayoutMpp.ResumeLayout(false);
            this._tableLayoutMpp.PerformLayout();
            ((ISupportInitialize)(this._pictureBoxMpp)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
