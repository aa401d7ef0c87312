/*
 * Edits the cable layout of each inverter: an AC line, an MPP tracker selection, a DC main line
 * and string lines, shown as four child controls stacked in panelConnectionsKopie. A tree groups
 * the inverter cables by module field, and a schematic picture sits above the editors. LoadPage
 * runs PrepareView, which builds the child controls, Data and Controller, and then LoadData, which
 * picks the first cable and tracker and fills the GUI. The child controls call back into the
 * public SetUserInput and SetDC methods. These write into the models of _aktKabel and
 * _aktStringKabel, and KabelInformationenUeberMethodenAktualisieren then refreshes the loss texts,
 * the DC link layout, the plan and the status. The shared flag _wert is set around every
 * programmatic fill of the editors so that the change events those fills raise do not write back
 * into the model.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.GUI.UserControls;
using QuareTix.PV.Main.Plan;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Units;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.WorkflowManager;
using Infragistics.Win.UltraWinTree;
using QuareTix.PV.Main.Properties;

#endregion //Usings

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// User Control Kabel
    /// </summary>
    public class ucCable : Page
    {
        #region privateMembers

        /// <summary>
        /// The inverter cable currently shown. LoadData sets it to Data.ErweiterungDerKabel[0], and
        /// tree_AfterSelect replaces it with the Tag of the selected node. The AC setters and the
        /// protective switch methods write into its Model.
        /// </summary>
        private EinKabelToCalculate _aktKabel;              // Kabel welches aktuell im Editor vorliegt
        /// <summary>
        /// The MPP tracker entry of _aktKabel being edited. MppTrackerGUIAendern picks it by combo
        /// index from the trackers whose NumberInSeries is not 0 and mirrors it into
        /// Controller.AktMppKabel. The DC and string setters write into its Model.
        /// </summary>
        private EinStringKabelToCalculate _aktStringKabel;     // liefert die Daten für das Kabel aktuell
        /// <summary>
        /// Backup filled by KabelVerschalten and copied back by RevKabelVerschalten. It stays null
        /// until the first copy, and while it is null a restore returns without doing anything.
        /// </summary>
        private EinKabelToCalculate _ausschnittKabel;              // Kopie des aktuellen Kabels zum Wiederherstellen
        /// <summary>
        /// While true, every SetUserInput and SetDC method, tree_AfterSelect and
        /// KabelInformationenUeberMethodenAktualisieren return at once. Change events raised while
        /// editors are filled from the model therefore neither write back nor recalculate.
        /// </summary>
        private bool _wert;                 // Bool um GUIBenachrichtigung zu US EinstellungsÄnderung abschalten zu können
        private ucCableACLeitung _userControlAC;    // Usercontrol für die ACLeitungen
        private ucCableMPPTracker _userControlMPP;  // UserControl für den Bereich MPPTracker
        private ucCableDCHauptleitung _userControlDC;   // UserControl für die DCHauptleitung
        private ucCableStrangleitungen _userControlStrang;  // UserControl ür die Strangleitungen
        /// <summary>
        /// Maps a cross section combo index to its millimetre value and a millimetre value back to
        /// its GUI text. Every cross section combo is filled from its QuerschnitteGUI list, so a
        /// combo index can be passed straight to GetMilimeterValueValueFromList.
        /// </summary>
        private CableUnitController _umrechnungsController;     // Controller für die Dropdownlisten

        private IContainer components;
        private ToolStripButton toolStripButtonUndo;
        private ToolStripButton toolStripButtonRedo;
        private ToolStripButton printToolStripButton;
        private ToolStripSeparator toolStripSeparatorKopieren;
        private ToolStripButton calculateToolStripButton;
        private TableLayoutPanel panelAM;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxKabelStrangInformation;
        private SplitContainer panelConnections;
        private UltraTree tree;
        private ToolStrip toolStripTree;
        private ToolStripButton kopierenTreeToolStripButton;
        private ToolStripButton einfuegenTreeToolStripButton;
        private PictureBox pictureBoxKabelUebersicht;
        private Label labelKabelUebersicht;
        private Label labelVerlustLeistung;
        private Label unitLabelGesamtverlust;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor umGesamtverlust;
        private Label ultraLabelGesamtverlust;
        private ContextMenuStrip contextMenuStripTree;
        private ToolStripMenuItem kabelVerschaltenToolStripMenuItem;
        private ToolStripMenuItem revKabelVerschaltenToolStripMenuItem;
        private ImageList images;
        private ToolTip toolTip1;
        private Infragistics.Win.Misc.UltraPanel panelConnectionsKopie;
        private Infragistics.Win.Misc.UltraPanel ucGroupBoxInfo;
        private RadioButton radioButtonGesamtverlust;
        private RadioButton radioButtonLeistungsfluss;
        private Infragistics.Win.Misc.UltraLabel ultraLabelPowerFlowCalculation;
        private Label labelVerlustProzent;
        private Infragistics.Win.Misc.UltraPanel ucGroupBoxKabelStrangInformation;
        private Label labelVerlustHinweis;
        private TableLayoutPanel tableLayoutPanelKabel;
        private Panel panelKabelOrientationzpannel;
        private Label labelHilfe;
        private PictureBox pictureBoxHilfe;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox ultraPictureBoxDiagram;
        private Label ultraLabelDiagram;
        #endregion privateMembers

        #region Constructors

        /// <summary>
        /// Konstruktor für Kabel
        /// </summary>
        public ucCable(string caption)
            : base(caption)
        {
            components = null;
            InitializeComponent();
        }

        #endregion //Constructors

        #region PropertyMethods

        /// <summary>
        /// Controller für die Kabelberechnungen
        /// </summary>
        public KabelController Controller { get; set; }
        /// <summary>
        /// Cable data of all inverters. PrepareView fetches it from KabelDataProvider on each load
        /// and hands it to the KabelController created there.
        /// </summary>
        public KabelToCalculate Data { get; set; }

        #endregion //PropertyMethods

        #region Methode

        /// <summary>
        /// Hier wird die Seite geladen
        /// </summary>
        public override void LoadPage()
        {
            // PrepareView must run first, because it creates the child controls, Data and
            // Controller that LoadData reads.
            PrepareView();
            LoadData();
        }

        /// <summary>
        /// Farben setzen, UserControls erzeugen und Controller anlegen
        /// </summary>
        private void PrepareView()
        {
            // The base page load runs here, before the colours are applied and the child controls
            // are built.
            base.LoadPage();
            panelConnections.BackColor = GuiConfig.Instance.BottomPanelsBordersToolBars;
            panelConnections.Panel1.BackColor = GuiConfig.Instance.BackGround;
            panelConnections.Panel2.BackColor = GuiConfig.Instance.BackGround;
            toolStripTree.BackColor = GuiConfig.Instance.BottomPanelsBordersToolBars;
            ultraLabelGesamtverlust.ForeColor = GuiConfig.Instance.HeadersAndDiagram;
            ultraGroupBoxKabelStrangInformation.ContentAreaAppearance.BorderColor = GuiConfig.Instance.BottomPanelsBordersToolBars;
            labelVerlustProzent.ForeColor = GuiConfig.Instance.HeadersAndDiagram;
            labelVerlustLeistung.ForeColor = GuiConfig.Instance.HeadersAndDiagram;

            // The four child controls are created again on every page load, so the panel is
            // cleared first to keep a second set from piling up. The order of adding (AC, MPP, DC,
            // string) is the top-to-bottom order that GuiSchickMachen lays out.
            panelConnectionsKopie.ClientArea.Controls.Clear();
            _userControlAC = new ucCableACLeitung(this);
            panelConnectionsKopie.ClientArea.Controls.Add(_userControlAC);
            _userControlMPP = new ucCableMPPTracker(this);
            panelConnectionsKopie.ClientArea.Controls.Add(_userControlMPP);
            _userControlDC = new ucCableDCHauptleitung(this);
            panelConnectionsKopie.ClientArea.Controls.Add(_userControlDC);
            _userControlStrang = new ucCableStrangleitungen(this);
            panelConnectionsKopie.ClientArea.Controls.Add(_userControlStrang);

            // A 6 point font in the configured family is shared by the loss labels of the AC, DC
            // and string editors.
            var font = new Font(GuiConfig.Instance.AlsavexFont.Name, 6f);
            _userControlAC.ucKabelEigenschaften.labelKabelVerlust.Font = font;
            _userControlDC.ucKabelEigenschaften.labelKabelVerlust.Font = font;
            _userControlStrang.ucKabelEigenschaften.labelKabelVerlust.Font = font;

            // Data and Controller are replaced on each load, so state held by the previous
            // controller is dropped.
            _umrechnungsController = new CableUnitController();
            Data = KabelDataProvider.Instance.GetKabelToCalculate();
            Controller = new KabelController(Data);
            // Restore stays disabled until KabelVerschalten has made a backup.
            AnzahlDerKabelRevUmrechnen(false);
            // Each cross section combo, including the uncoupled DC editor, gets the same list.
            // This keeps SelectedIndex aligned with the millimetre list in _umrechnungsController.
            KabelGuiInitialisieren(_userControlAC.ucKabelEigenschaften.comboBoxKabelQuerschnitt);
            KabelGuiInitialisieren(_userControlDC.ucKabelEigenschaften.comboBoxKabelQuerschnitt);
            KabelGuiInitialisieren(_userControlDC.ucKabelEigenschaftenUngekoppelte.comboBoxKabelQuerschnitt);
            KabelGuiInitialisieren(_userControlStrang.ucKabelEigenschaften.comboBoxKabelQuerschnitt);
            ultraPictureBoxDiagram.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
        }

        /// <summary>
        /// Laden der AC-Leitung
        /// </summary>
        public void LoadAcVorschlag()
        {
            // Selects the first list entry whose millimetre value is strictly greater than the AC
            // cross section the controller computed. For example, with entries 1.5, 2.5 and 4 and
            // a computed 2.5, the loop stops at 4, not at 2.5. If no entry is larger, the last
            // entry is selected.
            var cbox = _userControlAC.ucKabelEigenschaften.comboBoxKabelQuerschnitt;
            var querschnitt = Controller.GetLeitungsQuerschnittAc();
            for (var i = 0; i < cbox.Items.Count; i++)
            {
                if (_umrechnungsController.GetMilimeterValueValueFromList(i) > querschnitt)
                {
                    cbox.SelectedIndex = i;
                    return;
                }
            }
            cbox.SelectedIndex = cbox.Items.Count - 1;
        }

        /// <summary>
        /// Setzen des Vorschlags bei DC-Leitung
        /// </summary>
        public void LoadDcVorschlag()
        {
            var cbox = _userControlDC.ucKabelEigenschaften.comboBoxKabelQuerschnitt;

            // Same selection rule as LoadAcVorschlag, applied to the DC main line combo and the
            // controller's DC cross section.
            var querschnitt = Controller.GetLeitungsQuerschnittDc();
            for (var i = 0; i < cbox.Items.Count; i++)
            {
                if (_umrechnungsController.GetMilimeterValueValueFromList(i) > querschnitt)
                {
                    cbox.SelectedIndex = i;
                    return;
                }
            }
            cbox.SelectedIndex = cbox.Items.Count - 1;
        }

        /// <summary>
        /// Setzen des Vorschlags bei Strangleitung
        /// </summary>
        public void LoadStringVorschlag()
        {
            var cbox = _userControlStrang.ucKabelEigenschaften.comboBoxKabelQuerschnitt;

            // Same selection rule again, applied to the string line combo and the controller's
            // string cross section.
            var querschnit = Controller.GetLeitungsQuerschnittStrang();
            for (var i = 0; i < cbox.Items.Count; i++)
            {
                if (_umrechnungsController.GetMilimeterValueValueFromList(i) > querschnit)
                {
                    cbox.SelectedIndex = i;
                    return;
                }
            }
            cbox.SelectedIndex = cbox.Items.Count - 1;
        }

        /// <summary>
        /// Dynamische GUI Anpassung, wenn Fenster vergrößert oder verkleinert wird
        /// </summary>
        public void GuiSchickMachen()
        {
            // Layout pass that runs on resize, on splitter moves and after the DC link changes.
            // The 5 px gap is used for all spacing below.
            var kleinerAbstand = 5;
            // The inner panel leaves room for a vertical scroll bar of its host, and all child
            // controls get this same width.
            panelConnectionsKopie.Width = panelKabelOrientationzpannel.Width - SystemInformation.VerticalScrollBarWidth;
            var wide = panelConnectionsKopie.Width;       // alle Usercontrols deselben Breite geben
            // Five fractions summing to 1.0 (.37 + 3 × .18 + .11). They are handed to each child's
            // own GuiSchickMachen to split its text row.
            var widthRatios = new[] { .37, .18, .18, .18, .11 };  // prozentuale Anteile der einzelnen Texte für die Strangleitungen

            //Berechnungsart
            ultraLabelPowerFlowCalculation.Left = 0;
            // The radio buttons, the diagram label and the loss editor line up just right of the
            // tree splitter. That is why moving the splitter runs this method again.
            radioButtonLeistungsfluss.Left = panelConnections.SplitterDistance + kleinerAbstand;
            radioButtonGesamtverlust.Left = radioButtonLeistungsfluss.Left;
            ultraLabelDiagram.Left = radioButtonLeistungsfluss.Left;
            umGesamtverlust.Left = radioButtonGesamtverlust.Left + radioButtonGesamtverlust.Width + kleinerAbstand;
            unitLabelGesamtverlust.Left = umGesamtverlust.Left + umGesamtverlust.Width + kleinerAbstand;
            //Kabelübersicht
            labelKabelUebersicht.Left = kleinerAbstand;
            pictureBoxKabelUebersicht.Left = labelKabelUebersicht.Left + labelKabelUebersicht.Width + kleinerAbstand;
            //Hilfe
            labelHilfe.Left = kleinerAbstand;
            pictureBoxHilfe.Left = labelHilfe.Left + labelHilfe.Width + kleinerAbstand;
            //Gesamtverlust
            labelVerlustLeistung.Left = ucGroupBoxKabelStrangInformation.Left + ucGroupBoxKabelStrangInformation.Width - labelVerlustLeistung.Width - 2*kleinerAbstand;
            labelVerlustProzent.Left = labelVerlustLeistung.Left - labelVerlustProzent.Width - kleinerAbstand;
            ultraLabelGesamtverlust.Left = labelVerlustProzent.Left - ultraLabelGesamtverlust.Width - kleinerAbstand;
            labelVerlustHinweis.Left = ucGroupBoxKabelStrangInformation.Left + ucGroupBoxKabelStrangInformation.Width - labelVerlustHinweis.Width - 2*kleinerAbstand;

            // Children are stacked in collection order. Each Top is the running sum of the
            // previous heights plus 5 px gaps; for example, heights 100 and 80 give tops 0 and
            // 105, and top ends at 190.
            var top = 0;    //Position im Panel y-Koordinate
            // l starts true and is only updated after the AC control has been laid out. The MPP
            // control that follows it in the collection therefore takes the AC control's
            // isHorizontalLayout.
            var l = true;   //bestimmt die Anordnung der Kabelseite
            foreach (Control control in panelConnectionsKopie.ClientArea.Controls)
            {
                control.Width = wide - 2*kleinerAbstand;
                control.Left = kleinerAbstand;
                // The MPP layout flag must be set before its GuiSchickMachen call, so that its
                // sizing uses the new orientation.
                if (control is ucCableMPPTracker)
                {
                    ((ucCableMPPTracker) control).SetHorizontalLayout(l);
                }
                ((ICablePageItem) control).GuiSchickMachen(wide, kleinerAbstand, widthRatios);

                // Top is assigned after the child's own GuiSchickMachen, so the height added to
                // the running sum is the height after that child's layout.
                control.Top = top;
                top += control.Height + kleinerAbstand;

                //Beim userControlAC lässt sich wählen, ob waagrechte Anordnung aktiv ist oder nicht.
                if (control is ucCableACLeitung)
                {
                    l = ((ucCableACLeitung) control).isHorizontalLayout;
                }
            }
            // The panel is at least as tall as its host so it fills the visible area, and taller
            // when the stacked children need more room.
            panelConnectionsKopie.Height = Math.Max(top, panelKabelOrientationzpannel.Height);
        }

        /// <summary>
        /// Setzt den Userinput auf der AC-Seite
        /// </summary>
        public void SetUserInputACLeitung()
        {
            if (_wert) return;
            // Copies length, cross section and material from the AC editor into the current
            // cable's model. The cross section combo index is converted to millimetres and the
            // material is stored as its combo index; losses, plan and status are then
            // recalculated.
            _aktKabel.Model.KabellaengeAc.ValueGui = _userControlAC.ucKabelEigenschaften.uNEKabelLänge.Value.ToDouble();
            _aktKabel.Model.QuerschnittAc.Value = _umrechnungsController.GetMilimeterValueValueFromList(_userControlAC.ucKabelEigenschaften.comboBoxKabelQuerschnitt.SelectedIndex);
            _aktKabel.Model.KabelMaterialAC = _userControlAC.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex;
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// Komponenten auf der AC-Seite setzen
        /// </summary>
        public void SetUserInputLeitungsschutz()
        {
            if (_wert) return;
            var b = _userControlAC.checkBoxLeitungsschutzschalter.Checked;
            // An unchecked box stores an empty string. UpdateLeitungsschutzSchalter then computes
            // a suggestion when the box is checked and the text is empty, and redraws the plan.
            _aktKabel.Model.Leitungsschutzschalter = b ? _userControlAC.ultraTextEditorLeitungsschutzschalter.Text : "";
            UpdateLeitungsschutzSchalter();
        }

        /// <summary>
        /// Setzen der FI im Model
        /// </summary>
        public void SetUserInputFI()
        {
            if (_wert) return;
            var b = _userControlAC.checkBoxFI.Checked;
            // Same pattern as the line protection switch. An empty text with a checked box gets a
            // controller suggestion in UpdateFISchalter.
            _aktKabel.Model.FI = b ? _userControlAC.ultraTextEditorFI.Text : "";
            UpdateFISchalter();
        }

        /// <summary>
        /// Userinput auf der MPP-Seite setzen
        /// </summary>
        public void SetUserInputMPP()
        {
            if (_wert) return;
            // Reselects the tracker from the combo and reloads the DC and string editors from it
            // before recalculating. MppTrackerGUIAendern sets _wert itself, so the reload does not
            // write back.
            MppTrackerGUIAendern();
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// Userinput auf der DC-Seite setzen
        /// </summary>
        public void SetUserInputDCLeitung()
        {
            if (_wert) return;
            // The DC main line model takes its values from the coupled DC editor, and the cross
            // section index is converted to millimetres as on the AC side.
            _aktStringKabel.Model.KabellaengeDc.ValueGui = _userControlDC.ucKabelEigenschaften.uNEKabelLänge.Value.ToDouble();
            _aktStringKabel.Model.QuerschnittDc.Value = _umrechnungsController.GetMilimeterValueValueFromList(_userControlDC.ucKabelEigenschaften.comboBoxKabelQuerschnitt.SelectedIndex);
            _aktStringKabel.Model.DCKabelMaterial = _userControlDC.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex;
            // The uncoupled DC editor is set to the same length, cross section and material, so
            // both DC editors show one cable specification.
            _userControlDC.ucKabelEigenschaftenUngekoppelte.uNEKabelLänge.Value = _userControlDC.ucKabelEigenschaften.uNEKabelLänge.Value;
            _userControlDC.ucKabelEigenschaftenUngekoppelte.comboBoxKabelQuerschnitt.SelectedItem = _userControlDC.ucKabelEigenschaften.comboBoxKabelQuerschnitt.SelectedItem;
            _userControlDC.ucKabelEigenschaftenUngekoppelte.comboBoxKabelMaterial.SelectedIndex = _userControlDC.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex;
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// Userinput auf der Strang-Seite setzen
        /// </summary>
        public void SetUserInputStrang()
        {
            if (_wert) return;
            // The editor shows the total string cable length over all strings, while the model
            // stores the length per string. For example, 120 entered with 4 strings stores 30, and
            // AnzeigeAnpassen multiplies it back to 120 for display.
            _aktStringKabel.Model.KabellaengeString.ValueGui = _userControlStrang.ucKabelEigenschaften.uNEKabelLänge.Value.ToDouble() / _aktStringKabel.GetNumberOfStrings() ;
            _aktStringKabel.Model.QuerschnittString.Value = _umrechnungsController.GetMilimeterValueValueFromList(_userControlStrang.ucKabelEigenschaften.comboBoxKabelQuerschnitt.SelectedIndex);
            _aktStringKabel.Model.StringKabelMaterial = _userControlStrang.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex;
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// Aktualisierung im Model der DC-Verknüpfung
        /// </summary>
        public void SetDCVerknüpfung()
        {
            if (_wert) return;
            // Adjusts the control layout and labels first; the model value is then derived from
            // the checkbox and combo below.
            GUIAnDCVerknüpfungAnpassen();
            // DCVerknüpfung encoding as written here: -1 when strings are not combined, 0 for the
            // first combine option, otherwise the number read from the selected option text.
            if (!_userControlMPP.checkBoxZusammenfassenDerStränge.Checked)
            {
                _aktStringKabel.Model.DCVerknüpfung = -1;
            }
            else
            {
                if (_userControlMPP.comboBoxZusammenfassenDerStränge.SelectedIndex == -1)
                {
                    // A checked box with nothing selected falls back to the first option, which
                    // stores 0.
                    _userControlMPP.comboBoxZusammenfassenDerStränge.SelectedIndex = 0;
                }
                if (_userControlMPP.comboBoxZusammenfassenDerStränge.SelectedIndex == 0)
                {
                    _aktStringKabel.Model.DCVerknüpfung = 0;
                }
                else
                {
                    var verknuepfungsanzahl = 0;
                    try
                    {
                        // Only the first character of the option text is parsed, so one digit at
                        // most. If anything in this chain throws, the exception is discarded and 0
                        // is stored.
                        verknuepfungsanzahl =
                            _userControlMPP.comboBoxZusammenfassenDerStränge.SelectedItem.ToString()
                                .Substring(0, 1).ToInt();
                    }
                    catch (Exception)
                    {
                    }
                    _aktStringKabel.Model.DCVerknüpfung = verknuepfungsanzahl;
                }
            }
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// Aktualisierung im Model des DC-Trenners
        /// </summary>
        public void SetDCTrenner()
        {
            if (_wert) return;
            // The combo index is stored directly as DCTrennschalter. Index 0 is pushed to every
            // tracker of the cable, while 1 or 2 only overwrites trackers still at 0. For example,
            // trackers at 0, 2 and 1 with a new value of 1 become 1, 2 and 1.
            _aktStringKabel.Model.DCTrennschalter = _userControlMPP.comboBoxDCTrennschalter.SelectedIndex;
            if (_aktStringKabel.Model.DCTrennschalter == 0)
            {
                foreach (var stringKabel in _aktKabel.ErweiterungDerStringKabel)
                {
                    stringKabel.Model.DCTrennschalter = _aktStringKabel.Model.DCTrennschalter;
                }
            }
            if (_aktStringKabel.Model.DCTrennschalter == 1 || _aktStringKabel.Model.DCTrennschalter == 2)
            {
                foreach (var stringKabel in _aktKabel.ErweiterungDerStringKabel)
                {
                    if (stringKabel.Model.DCTrennschalter == 0)
                    {
                        stringKabel.Model.DCTrennschalter = _aktStringKabel.Model.DCTrennschalter;
                    }
                }
            }
            // Only the plan is redrawn; losses and status are not recalculated here.
            UpdatePlan();
        }

        /// <summary>
        /// GUI an DC-Ausführung anpassen/initialiseren
        /// </summary>
        public void GUIAnDCVerknüpfungAnpassen()
        {
            // The current choice is saved before the items are rebuilt and restored at the end. A
            // negative index counts as 0.
            var dcAusfuehrung = _userControlMPP.comboBoxDCTrennschalter.SelectedIndex;
            if (dcAusfuehrung < 0) dcAusfuehrung = 0;
            _userControlMPP.comboBoxDCTrennschalter.Items.Clear();
            // Two base entries are always added. The GAK entry is appended below only when strings
            // are combined with the first option.
            _userControlMPP.comboBoxDCTrennschalter.Items.AddRange(new[] { Resources.RS_DCTrennerImWR, Resources.RS_DCTrennerSeparat });

            //Status ob DC-Hauptleitung im UserControl enthalten ist
            var vorhanden = panelConnectionsKopie.ClientArea.Controls.Contains(_userControlDC);
            // Without combining, the strings run directly to the inverter, so the DC main line
            // control is taken out of the stack.
            if (!_userControlMPP.checkBoxZusammenfassenDerStränge.Checked) //ohne GAK, Anzeige:"Strangleitungen"
            {

                //Wenn vorhandenen, entfernen, sonst ignorieren
                if (vorhanden) panelConnectionsKopie.ClientArea.Controls.Remove(_userControlDC);
                _userControlStrang.ultraLabelStrangleitungen.Text = Resources.RS_Strangleitung + StringkabelBeschriftung(_aktStringKabel);

            }
            else //mit GAK
            {
                // True when the first combine option is selected, which stores DCVerknüpfung 0.
                // The labels then name the DC main line; otherwise they name the collecting line
                // and show the number of linked strings.
                var visible = _userControlMPP.comboBoxZusammenfassenDerStränge.SelectedIndex == 0;

                _userControlDC.groupBoxInhalt.Text = (visible ? Resources.RS_DCHauptleitung : Resources.RS_Sammelleitung) + MppTrackerKabelBeschriftung(_aktStringKabel);
                _userControlDC.ultraLabelDCLeitung.Text = visible ? Resources.RS_VonWRzuGAK + "x2 [+/-]" + Resources.RS_Hin_und_Rück + "x2 [+/-]" : Resources.RS_VonWRzuTStecker + "x" + Resources.RS_Hin_und_Rück + "x" + string.Format("{0}.", _aktStringKabel.Model.AnzahlVerknuepfterStraenge);
                _userControlStrang.ultraLabelStrangleitungen.Text = (visible ? Resources.RS_VonGAKzuStrang : Resources.RS_Strangleitung) + StringkabelBeschriftung(_aktStringKabel);
                if (visible)
                {
                    _userControlMPP.comboBoxDCTrennschalter.Items.Add(Resources.RS_DCTrennerImGAK);
                }

                //wenn Hauptleitung nicht vorhanden dann soll ein DC-Kabel zwischen Haupt und Strang eingefügt werden
                if (!vorhanden)
                {
                    // Puts the DC control back in the stack ahead of the string control. Both are
                    // removed, appended as string then DC, and the string control is moved past
                    // DC. Starting from AC at 0 and MPP at 1, DC ends at 2 and the string control
                    // at 3.
                    panelConnectionsKopie.ClientArea.Controls.Remove(_userControlDC);
                    panelConnectionsKopie.ClientArea.Controls.Remove(_userControlStrang);
                    panelConnectionsKopie.ClientArea.Controls.AddRange(new Control[] { _userControlStrang, _userControlDC });
                    var dcHauptleitungsIndex = panelConnectionsKopie.ClientArea.Controls.IndexOf(_userControlDC);
                    panelConnectionsKopie.ClientArea.Controls.SetChildIndex(_userControlStrang, dcHauptleitungsIndex + 1);
                }
            }

            //Text der GroupBox setzen
            _userControlStrang.groupBoxInhalt.Text = Resources.RS_Strangleitungen + MppTrackerKabelBeschriftung(_aktStringKabel);

            //UserControl UngekoppelteStränge
            if (_aktStringKabel.Model.AnzahlUnverknuepfterStraenge > 0)
            {
                //Dynamische Texteinblendung bei vorhandenen ungekoppelten Strängen
                _userControlDC.ultraLabelUngekoppelte.Text = Resources.RS_VonWRzuStrang + "x" + Resources.RS_Hin_und_Rück + "x";
                _userControlDC.ultraLabelUngekoppelte.Text += " [" + _aktStringKabel.Model.AnzahlUnverknuepfterStraenge + "]";

                //visible
                _userControlDC.ultraLabelUngekoppelte.Visible = true;
                _userControlDC.ucKabelEigenschaftenUngekoppelte.Visible = true;

                //Wenn kein Quersschnitt ausgewählt wird, wählen Sie den 1. Querschnitt
                if (_userControlDC.ucKabelEigenschaftenUngekoppelte.comboBoxKabelQuerschnitt.SelectedIndex == -1)
                {
                    // Ensures the shown uncoupled editor has a cross section selected.
                    _userControlDC.ucKabelEigenschaftenUngekoppelte.comboBoxKabelQuerschnitt.SelectedIndex = 0;
                }
            }
            else
            {
                //nicht visible
                _userControlDC.ultraLabelUngekoppelte.Visible = false;
                _userControlDC.ucKabelEigenschaftenUngekoppelte.Visible = false;
            }
            // Restores the saved switch choice, or uses 0 if the rebuilt list is too short for it,
            // for example when the GAK entry was dropped.
            _userControlMPP.comboBoxDCTrennschalter.SelectedIndex = dcAusfuehrung >= _userControlMPP.comboBoxDCTrennschalter.Items.Count ? 0 : dcAusfuehrung;
            // The layout runs again because controls may have been added, removed or hidden above.
            GuiSchickMachen();
        }

        /// <summary>
        /// Erstellt die Beschriftung für die Stränge
        /// </summary>
        /// <param name="k"></param>
        /// <returns></returns>
        private string StringkabelBeschriftung(EinStringKabelToCalculate k)
        {
            // Builds "x" plus the string count, followed by a bracket with a 1 on each side of the
            // resource text. For example, 4 strings give "x4 [1…1]" with the resource text in
            // place of the dots.
            return string.Format("x{0} {1}", k.GetNumberOfStrings(), "[1" + Resources.RS_Hin_und_Rück + "1]");
        }

        /// <summary>
        /// Erstellt die Beschriftung für den MPP-Tracker
        /// </summary>
        /// <param name="k"></param>
        /// <returns></returns>
        private string MppTrackerKabelBeschriftung(EinStringKabelToCalculate k)
        {
            // Tracker resource text followed directly by the tracker's own reference text.
            return string.Format("{0}{1}", Resources.RS_MPPTracker, k.BezugsText);
        }

        /// <summary>
        /// Initialsierung der ComboBoxen eines UserControls
        /// </summary>
        /// <param name="cbox"></param>
        private void KabelGuiInitialisieren( ComboBox cbox )
        {
            // The list is cleared first so that repeated loads do not duplicate entries, and the
            // dropdown is made as wide as the combo.
            cbox.Items.Clear();
            cbox.Items.AddRange( _umrechnungsController.QuerschnitteGUI );
            cbox.DropDownWidth = cbox.Width;
         
        }

        /// <summary>
        /// Daten der GUI laden
        /// </summary>
        private void LoadData()
        {
            // _wert stays true while the first cable and tracker are chosen and the tree is built.
            // Node selections made by KabelTreeInitialisieren therefore do not run the context
            // switch in tree_AfterSelect.
            _wert = true;
            // Needs at least one cable in Data and one tracker entry in it, otherwise index 0
            // throws.
            _aktKabel = Data.ErweiterungDerKabel[0];
            ModelClass.Instance.KabelData.SelectedWRID = _aktKabel.Model.Wechselrichter.WrGuid;  //ID setzen
            _aktStringKabel = _aktKabel.ErweiterungDerStringKabel[0];
            Controller.AktMppKabel = _aktStringKabel;

            UmrechnungsListenAnpassen();
            KabelTreeInitialisieren();
            _wert = false;

            // KabelDatenLaden sets and clears _wert itself and ends with a full recalculation.
            KabelDatenLaden();
            // Setting the radio button can raise gesamtverlust_CheckedChanged, which writes the
            // same mode back and refreshes. BerechnungsmethodeAnpassen then applies the mode to
            // the GUI in any case.
            radioButtonGesamtverlust.Checked = ModelClass.Instance.ACNetz.IsGesamtverlust;
            BerechnungsmethodeAnpassen();
            GuiSchickMachen();
        }

        /// <summary>
        /// Umrechnungslisten anpassen
        /// </summary>
        private void UmrechnungsListenAnpassen()
        {
            // All three length unit labels take the AC length unit text, while the minimum and
            // maximum values below are set per line type.
            _userControlAC.ucKabelEigenschaften.labelKabellängeUnit.Text = _aktKabel.Model.KabellaengeAc.UnitText;
            _userControlDC.ucKabelEigenschaften.labelKabellängeUnit.Text = _aktKabel.Model.KabellaengeAc.UnitText;
            _userControlStrang.ucKabelEigenschaften.labelKabellängeUnit.Text = _aktKabel.Model.KabellaengeAc.UnitText;

            _userControlAC.ucKabelEigenschaften.uNEKabelLänge.MinValue = _aktKabel.Model.KabellaengeAc.MinGui;
            _userControlAC.ucKabelEigenschaften.uNEKabelLänge.MaxValue = _aktKabel.Model.KabellaengeAc.MaxGui;

            // The DC and string limits come from the first tracker entry and are applied to every
            // tracker.
            _userControlDC.ucKabelEigenschaften.uNEKabelLänge.MinValue = _aktKabel.ErweiterungDerStringKabel[0].Model.KabellaengeDc.MinGui;
            _userControlDC.ucKabelEigenschaften.uNEKabelLänge.MaxValue = _aktKabel.ErweiterungDerStringKabel[0].Model.KabellaengeDc.MaxGui;

            _userControlStrang.ucKabelEigenschaften.uNEKabelLänge.MinValue = _aktKabel.ErweiterungDerStringKabel[0].Model.KabellaengeString.MinGui;
            _userControlStrang.ucKabelEigenschaften.uNEKabelLänge.MaxValue = _aktKabel.ErweiterungDerStringKabel[0].Model.KabellaengeString.MaxGui;

            //Beschriftung und Einheit des Gesamtverlusts
            ultraLabelGesamtverlust.Text = string.Format(Resources.RS_GesamtverlustKabel, ModelClass.Instance.ACNetz.Gesamtverlust.Caption);
            unitLabelGesamtverlust.Text = ModelClass.Instance.ACNetz.Gesamtverlust.UnitText;
            //Kabelverlust in %
            umGesamtverlust.MinValue = ModelClass.Instance.ACNetz.Gesamtverlust.MinGui;
            umGesamtverlust.MaxValue = ModelClass.Instance.ACNetz.Gesamtverlust.MaxGui;

            // Copying is enabled only when more than one inverter cable exists.
            AnzahlDerKabelUmrechnen(Data.ErweiterungDerKabel.Count > 1);
        }

        /// <summary>
        /// TreeView mit Ergebnissen der Wechselrichters füllen
        /// </summary>
        private void KabelTreeInitialisieren()
        {
            // Root nodes are keyed by module field id, so cables of the same field are grouped
            // under one root. Child keys are the cable's index in Data.ErweiterungDerKabel.
            tree.Nodes.Clear();
            for (var i = 0; i < Data.ErweiterungDerKabel.Count; i++)
            {
                var k = Data.ErweiterungDerKabel[i];
                var modulfeldGuid = k.ModulfeldId;
                UltraTreeNode nd;
                if (tree.Nodes.Exists(modulfeldGuid.ToString()))
                {
                    nd = tree.Nodes[modulfeldGuid.ToString()];    //Node extistiert
                }
                else
                {
                    var name = k.ModulfeldName;
                    nd = tree.Nodes.Add(k.ModulfeldId.ToString(), name);
                    nd.Expanded = true;
                    nd.LeftImages.Add(Images.modulflaeche);
                }
                var text = Resources.RS_KabelZu + " " + k.VerschaltungsText;
                var nd2 = nd.Nodes.Add(i.ToString(), text);
                nd2.Override.ColumnSet = tree.ColumnSettings.ColumnSets["TreeViewSpalten"];
                nd2.Cells[0].Value = text;
                nd2.Cells[0].Appearance.Image = Images.kabel;
                // The Tag holds the cable object that tree_AfterSelect switches to.
                nd2.Tag = k;

                // Only the node of the current cable ends up selected. _wert, set by LoadData,
                // keeps this selection from triggering a context switch.
                nd2.Selected = k == _aktKabel;
            }
            // Tree sizing is left to the shared GuiConfig helper after all nodes exist.
            GuiConfig.SizeUltraTree(tree);
        }

        /// <summary>
        /// Überträgt die Werte des aktuellen Kabels in die GUI
        /// </summary>
        private void KabelDatenLaden()
        {
            _wert = true;
            // Model values are moved into the AC editors while _wert is true, so their change
            // events do not write back.
            _userControlAC.ucKabelEigenschaften.comboBoxKabelQuerschnitt.SelectedItem = _umrechnungsController.GetGuiCrossSection(_aktKabel.Model.QuerschnittAc.Value);
            _userControlAC.ucKabelEigenschaften.uNEKabelLänge.Value = _aktKabel.Model.KabellaengeAc.ValueGui;
            _userControlAC.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex = _aktKabel.Model.KabelMaterialAC;

            //Schutzschalter neu vorschlagen, falls sich der maximale AC-Strom geändert hat
            var model = _aktKabel.Model;
            // Protective switch suggestions are reloaded only when the inverter's maximum AC
            // current differs from the stored tempCurrentAC. The stored value is then updated, so
            // the next load reloads only if the current changes again.
            model.reloadFI = model.reloadLeitungsschutzschalter = false;
            if (_aktKabel.MaxCurrentAC != _aktKabel.Model.tempCurrentAC)
            {
                model.reloadFI = model.reloadLeitungsschutzschalter = true;
                _aktKabel.Model.tempCurrentAC = _aktKabel.MaxCurrentAC;
            }

            // The checkbox and text are cleared first and then filled from the model when it holds
            // a non-empty value. An empty model string therefore leaves the box unchecked.
            _userControlAC.checkBoxLeitungsschutzschalter.Checked = false;
            _userControlAC.ultraTextEditorLeitungsschutzschalter.Text = "";
            if (!string.IsNullOrEmpty(_aktKabel.Model.Leitungsschutzschalter))
            {
                _userControlAC.checkBoxLeitungsschutzschalter.Checked = true;
                _userControlAC.ultraTextEditorLeitungsschutzschalter.Text = _aktKabel.Model.Leitungsschutzschalter;
            }
            // Runs UpdateLeitungsschutzSchalter, which syncs model and editor, redraws the plan
            // and collects errors, and then clears the reload flag.
            if (_aktKabel.Model.reloadLeitungsschutzschalter)
            {
                UpdateLeitungsschutzSchalter();
                _aktKabel.Model.reloadLeitungsschutzschalter = false;
            }
            // The pole count shown equals the number of feed-in phases.
            _userControlAC.ultraLabelLSPolzahl.Text = string.Format("{0} " + Resources.RS_Polig, _aktKabel.AnzahlEinspeisephasen);

            _userControlAC.checkBoxFI.Checked = false;
            _userControlAC.ultraTextEditorFI.Text = "";
            if (!string.IsNullOrEmpty(_aktKabel.Model.FI))
            {
                _userControlAC.checkBoxFI.Checked = true;
                _userControlAC.ultraTextEditorFI.Text = _aktKabel.Model.FI;
            }
            if (_aktKabel.Model.reloadFI)
            {
                UpdateFISchalter();
                _aktKabel.Model.reloadFI = false;
            }

            // Maximum number of DC strings the inverter accepts.
            _userControlMPP.ultraLabelMaxAnzahlSträngeValue.Text = _aktKabel.DCInputCount.ToString();
            _userControlMPP.comboBoxMPPTrackerAuswahl.Items.Clear();
            // Only MPP trackers that have modules in series are listed. The selected combo index
            // is then used as the index among these listed trackers.
            foreach (var stringKabel in _aktKabel.ErweiterungDerStringKabel.Where(s => s.Model.MppTracker.NumberInSeries != 0))
            {
                _userControlMPP.comboBoxMPPTrackerAuswahl.Items.Add(string.Format(stringKabel.BezugsText));
            }
            // Selecting index 0 needs at least one tracker with modules in series.
            _userControlMPP.comboBoxMPPTrackerAuswahl.SelectedIndex = 0;
            // Called explicitly because SetUserInputMPP returns early while _wert is true.
            MppTrackerGUIAendern();
            _wert = false;
            // Runs after _wert is cleared, because it returns immediately while the flag is set.
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// Zeichnet den Schaltplan der Kabelseite neu
        /// </summary>
        private void UpdatePlan()
        {
            // A new presenter draws each time. The box width goes to PaintElements and the height
            // is assigned before PaintSchaltplan renders the bitmap.
            var plan = new PlanPresenter { PlanAusfuehrung = PlanArt.Kabelseite };
            plan.PaintElements(ultraPictureBoxDiagram.Width);
            plan.HeightBitmap = ultraPictureBoxDiagram.Height;
            ultraPictureBoxDiagram.Image = plan.PaintSchaltplan();
        }

        /// <summary>
        /// Aktualisiert die Anzeige der Werte für MPPTracker
        /// </summary>
        private void MppTrackerGUIAendern()
        {
            _wert = true;
            //MPPTracker Anzeige Änderungen
            _aktStringKabel = _aktKabel.ErweiterungDerStringKabel.Where(s => s.Model.MppTracker.NumberInSeries != 0).ElementAt(_userControlMPP.comboBoxMPPTrackerAuswahl.SelectedIndex);
            Controller.AktMppKabel = _aktStringKabel;
            AnzeigeAnpassen();
            // Rebuilds the DC link labels, the switch list and the control stack for the newly
            // chosen tracker.
            GUIAnDCVerknüpfungAnpassen();

            _wert = false;
        }

        /// <summary>
        /// Überträgt die Werte des aktuellen MPP-Trackers in die GUI
        /// </summary>
        private void AnzeigeAnpassen()
        {
            // The DC length and material go into both the coupled and the uncoupled DC editors.
            _userControlDC.ucKabelEigenschaften.uNEKabelLänge.Value = _aktStringKabel.Model.KabellaengeDc.ValueGui;
            _userControlDC.ucKabelEigenschaftenUngekoppelte.uNEKabelLänge.Value = _userControlDC.ucKabelEigenschaften.uNEKabelLänge.Value;
            // Displays the total string length, which is the per-string value times the number of
            // strings.
            _userControlStrang.ucKabelEigenschaften.uNEKabelLänge.Value = (_aktStringKabel.Model.KabellaengeString.ValueGui * _aktStringKabel.GetNumberOfStrings());
            _userControlDC.ucKabelEigenschaften.comboBoxKabelQuerschnitt.SelectedItem = _umrechnungsController.GetGuiCrossSection(_aktStringKabel.Model.QuerschnittDc.Value);
            _userControlStrang.ucKabelEigenschaften.comboBoxKabelQuerschnitt.SelectedItem = _umrechnungsController.GetGuiCrossSection(_aktStringKabel.Model.QuerschnittString.Value);

            _userControlDC.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex = _aktStringKabel.Model.DCKabelMaterial;
            _userControlDC.ucKabelEigenschaftenUngekoppelte.comboBoxKabelMaterial.SelectedIndex = _userControlDC.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex;
            _userControlStrang.ucKabelEigenschaften.comboBoxKabelMaterial.SelectedIndex = _aktStringKabel.Model.StringKabelMaterial;

            _userControlMPP.ultraLabelAnzahlSträngeInFeldValue.Text = _aktStringKabel.GetNumberOfStrings().ToString();

            // DC-Verknüpfungslisten bauen und Einstellung laden
            var dcVerknüpfung = _aktStringKabel.VerschaltungsoptionenZwischenMPPundStrangNeu(_aktStringKabel.GetNumberOfStrings(), _aktKabel.DCInputCount);
            _userControlMPP.comboBoxZusammenfassenDerStränge.Items.Clear();
            // With options available, combining is enabled and checked by default, and then
            // unchecked if the model holds -1.
            if (dcVerknüpfung.Count > 0)
            {
                _userControlMPP.checkBoxZusammenfassenDerStränge.Enabled = true;
                _userControlMPP.checkBoxZusammenfassenDerStränge.Checked = true;
                _userControlMPP.comboBoxZusammenfassenDerStränge.Enabled = true;
                _userControlMPP.comboBoxZusammenfassenDerStränge.Items.AddRange(dcVerknüpfung.ToArray());

                switch (_aktStringKabel.Model.DCVerknüpfung)
                {
                    case -1:
                        _userControlMPP.checkBoxZusammenfassenDerStränge.Checked = false;
                        break;
                    case 0:
                        _userControlMPP.comboBoxZusammenfassenDerStränge.SelectedIndex = 0;
                        break;
                    default:
                        {
                            //in der Combobox das ausgwählte Item suchen und auswählen
                            var verknüpfungsZahl = _aktStringKabel.Model.DCVerknüpfung.ToString();
                            foreach (var item in _userControlMPP.comboBoxZusammenfassenDerStränge.Items)
                            {
                                if (!item.ToString().Contains(verknüpfungsZahl)) continue;
                                _userControlMPP.comboBoxZusammenfassenDerStränge.SelectedItem = item;
                                break;
                            }
                        }
                        break;
                }
            }
            else
            {
                _userControlMPP.checkBoxZusammenfassenDerStränge.Enabled = false;
                _userControlMPP.checkBoxZusammenfassenDerStränge.Checked = false;
                _userControlMPP.comboBoxZusammenfassenDerStränge.Enabled = false;
            }
            //falls Strangzahl größer als der Wechselrichtereingänge
            if (_aktStringKabel.GetNumberOfStrings() > _aktKabel.DCInputCount)
            {
                _userControlMPP.checkBoxZusammenfassenDerStränge.Checked = true;
                _userControlMPP.checkBoxZusammenfassenDerStränge.Enabled = false;
                //falls in dem Fall die Dropdowliste leer ist
                if (_userControlMPP.comboBoxZusammenfassenDerStränge.SelectedIndex == -1)
                {
                    _userControlMPP.comboBoxZusammenfassenDerStränge.SelectedIndex = 0;
                }
            }
            //DC-Trennschalter
            if (!(_aktStringKabel.Model.DCTrennschalter < _userControlMPP.comboBoxDCTrennschalter.Items.Count - 1))
            {
                _userControlMPP.comboBoxDCTrennschalter.Items.Add(Resources.RS_DCTrennerImGAK);
            }
            _userControlMPP.comboBoxDCTrennschalter.SelectedIndex = _aktStringKabel.Model.DCTrennschalter;

            // Returns at once when reached through MppTrackerGUIAendern, which holds _wert true.
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// Gesamtverlust vDE
        /// </summary>
        private void BerechnungsmethodeAnpassen()
        {
            // The flag suppresses the recalculation that the total loss editor's ValueChanged
            // handler would otherwise trigger.
            _wert = true;
            var b = ModelClass.Instance.ACNetz.IsGesamtverlust;

            //datanbindung Gesamtverlust
            umGesamtverlust.Value = ModelClass.Instance.ACNetz.Gesamtverlust.ValueGui;
            ultraLabelDiagram.Visible = QuareTix.PV.Main.Visual3D.Visual3DController.HasKabel;
            // Row 2 of panelAM is 80 px when the 3D model has cables and 60 px otherwise, to make
            // room for the diagram label.
            panelAM.RowStyles[2].Height = QuareTix.PV.Main.Visual3D.Visual3DController.HasKabel ? 80 : 60;

            var model = ModelClass.Instance.Visual3DModel;
            if (QuareTix.PV.Main.Visual3D.Visual3DController.HasKabel)
            {
                var text = Resources.ucCable_SetModus_In_3D_Visualisierung_errechneter_DC_Gesamtverlust;
                if (model.AufgestVorh)
                {
                    text = Resources.ucCable_SetModus_In_3D_Visualisierung_errechneter_DC_Gesamtverlust_der_dachparallelen_Anlagenteile;
                }
                // The relative loss from the 3D model is shown in percent, rounded to two
                // decimals; for example, 0.01234 appears as 1.23.
                ultraLabelDiagram.Text = string.Format(Resources.InformationText,
                    text,
                    (model.RelativeKabelVerluste*100).Round(2));
            }
            // Panel für Berechung nach vDE entfernen
            if (b)
            {
                ultraGroupBoxKabelStrangInformation.Visible = !b;
                ultraGroupBoxKabelStrangInformation.Enabled = !b;
            }
            else
            {
                ultraGroupBoxKabelStrangInformation.Enabled = !b;
                ultraGroupBoxKabelStrangInformation.Visible = !b;
            }
            // The total loss editor and its unit are shown only in total-loss mode.
            umGesamtverlust.Visible = b;
            unitLabelGesamtverlust.Visible = b;

            labelVerlustLeistung.Text = Controller.GesamtVerlustLeistungText;

            pictureBoxKabelUebersicht.Visible = !b;
            labelKabelUebersicht.Visible = !b;
            pictureBoxHilfe.Visible = !b;
            labelHilfe.Visible = !b;

            // Both info icons switch to their disabled images in total-loss mode, when they are
            // also hidden.
            pictureBoxKabelUebersicht.Image = b ? Images.meldungen_infoDisabled : Images.meldungen_info;
            pictureBoxHilfe.Image = b ? Images.meldungen_infoDisabled : Images.meldungen_info;

            _wert = false;
        }

        /// <summary>
        /// Aktualisierung der Informationen dynamisch
        /// </summary>
        private void KabelInformationenUeberMethodenAktualisieren()
        {
            if (_wert) return;
            // Loss texts come from the controller, based on the models the setters have just
            // written.
            _userControlAC.ucKabelEigenschaften.labelKabelVerlust.Text = Controller.GetLeitungsVerlustAcText();
            _userControlDC.ucKabelEigenschaften.labelKabelVerlust.Text = Controller.GetLeitungsVerlustDcText();
            _userControlStrang.ucKabelEigenschaften.labelKabelVerlust.Text = Controller.GetLeitungsVerlustStrangText();
            labelVerlustProzent.Text = Controller.GesamtVerlustProText;
            labelVerlustLeistung.Text = Controller.GesamtVerlustLeistungText;
            // Re-runs the DC link layout so that labels showing string counts stay current, then
            // redraws the plan and updates the status.
            GUIAnDCVerknüpfungAnpassen();

            UpdatePlan();
            UpdateStatus();
        }

        /// <summary>
        /// Regelt wie viele Kabelelemente vorliegen
        /// Mehr als 1 -> auch verschalten möglich
        /// </summary>
        /// <param name="b">Anzahl der Kabel gibt 1 oder mehr</param>
        private void AnzahlDerKabelUmrechnen(bool b)
        {
            // Item 0 of the tree context menu is copy and item 1 is restore. The toolbar buttons
            // take their tooltips from these items.
            kopierenTreeToolStripButton.Enabled = b;
            contextMenuStripTree.Items[0].Enabled = b;
            kopierenTreeToolStripButton.ToolTipText = contextMenuStripTree.Items[0].Text;
        }

        /// <summary>
        /// Regelt ob das Wiederherstellen möglich ist
        /// </summary>
        /// <param name="b">Wiederherstellen freigegeben</param>
        private void AnzahlDerKabelRevUmrechnen(bool b)
        {
            einfuegenTreeToolStripButton.Enabled = b;
            contextMenuStripTree.Items[1].Enabled = b;
            einfuegenTreeToolStripButton.ToolTipText = contextMenuStripTree.Items[1].Text;
        }

        /// <summary>
        /// Sicherungskopie des aktuellen Kabels anlegen
        /// </summary>
        private void KabelVerschalten()
        {
            // The backup gets one empty tracker entry per tracker of the current cable before Copy
            // runs, so both cables have the same number of entries.
            _ausschnittKabel = new EinKabelToCalculate(new AKabel());
            for (var i = 0; i < _aktKabel.ErweiterungDerStringKabel.Count; i++)
            {
                var neuerString = new EinStringKabelToCalculate(new MppKabel());
                _ausschnittKabel.ErweiterungDerStringKabel.Add(neuerString);
            }
            _ausschnittKabel.Copy(_aktKabel);
            AnzahlDerKabelRevUmrechnen(true);
        }

        /// <summary>
        /// Stellt das aktuelle Kabel aus der Sicherungskopie wieder her
        /// </summary>
        private void RevKabelVerschalten()
        {
            if (_ausschnittKabel == null)
            {
                return;
            }
            // The backup is copied into the current cable and the GUI reloaded. The backup is
            // kept, so restore can be repeated.
            _aktKabel.Copy(_ausschnittKabel);   //Daten zurückkopieren
            KabelDatenLaden();                  //neu laden
        }

        /// <summary>
        /// Aktualisiert die Anzeige des Leitungsschutzschalters im UserControl
        /// </summary>
        private void UpdateLeitungsschutzSchalter()
        {
            // A checked box with empty text gets a controller suggestion based on maximum AC
            // current, transformer and ENS flags, written to both model and editor. A checked box
            // with text stores that text, and an unchecked box clears both. The plan is then
            // redrawn and errors are sent.
            if (_userControlAC.checkBoxLeitungsschutzschalter.Checked)
            {
                if (_userControlAC.ultraTextEditorLeitungsschutzschalter.Text == "")
                {
                    _aktKabel.Model.Leitungsschutzschalter = Controller.LeitungsSchutzschalter(_aktKabel.MaxCurrentAC, _aktKabel.HasTansformer, _aktKabel.HasENS);
                    _userControlAC.ultraTextEditorLeitungsschutzschalter.Text = _aktKabel.Model.Leitungsschutzschalter;
                }
                else
                {
                    _aktKabel.Model.Leitungsschutzschalter = _userControlAC.ultraTextEditorLeitungsschutzschalter.Text;
                }
            }
            else
            {
                _aktKabel.Model.Leitungsschutzschalter = "";
                _userControlAC.ultraTextEditorLeitungsschutzschalter.Text = "";
            }
            UpdatePlan();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// Aktualisiert die Anzeige des FI-Schalters im UserControl
        /// </summary>
        private void UpdateFISchalter()
        {
            if (_userControlAC.checkBoxFI.Checked)
            {
                if (_userControlAC.ultraTextEditorFI.Text == "")
                {
                    // The FI suggestion depends only on the maximum AC current.
                    _aktKabel.Model.FI = Controller.FehlerstromSchutzschalter(_aktKabel.MaxCurrentAC);
                    _userControlAC.ultraTextEditorFI.Text = _aktKabel.Model.FI;
                }
                else
                {
                    _aktKabel.Model.FI = _userControlAC.ultraTextEditorFI.Text;
                }
            }
            else
            {
                _aktKabel.Model.FI = "";
                _userControlAC.ultraTextEditorFI.Text = "";
            }
            UpdatePlan();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// Handler Click der Kabelübersicht
        /// </summary>
        /// <param name="sender">PictureBox</param>
        /// <param name="e"></param>
        private void ucButtonKosten_OnClick(object sender, EventArgs e)
        {
            //DAtenerfassung
            var list = new List<List<string>>();
            // Each overview key is split at "|". Part 0 chooses the label (0 gives standard AC,
            // anything else string cable), part 1 is a cross section in millimetres turned into
            // GUI text, and part 2 is inserted as given. The value is the length, rounded to one
            // decimal and shown with the AC length unit.
            foreach (var v in Controller.KabelUebersicht)
            {
                var gui = new List<string>();
                var strings = v.Key.Split(new[] { "|" }, StringSplitOptions.None);
                var cable1 = string.Format(Resources.CableText, (strings[0].ToInt() == 0) ? Resources.RS_StandardAC : Resources.RS_Strangkabel,
                    strings[2], _umrechnungsController.GetGuiCrossSection(strings[1].ToDouble()));
                gui.Add(cable1);
                var cable2 = string.Format(Resources.RS_Kabelstueck, Math.Round(v.Value, 1), Data.ErweiterungDerKabel[0].Model.KabellaengeAc.UnitText);
                gui.Add(cable2);
                list.Add(gui);

            }

            var list2 = new List<List<string>>();
            // Component names come from the checkbox texts and resources, and counts are formatted
            // with the invariant culture.
            foreach (var v in Controller.KomponentenUebersicht(_userControlAC.checkBoxLeitungsschutzschalter.Text, _userControlAC.checkBoxFI.Text, Resources.RS_MinimaleAnzahlTrafos, Resources.RS_MinimaleAnzahlEnS))
            {
                var gui = new List<string>();
                gui.Add(v.Key);
                gui.Add(v.Value.ToString(CultureInfo.InvariantCulture));
                list2.Add(gui);
            }

            // The dialog is modal and is disposed when it closes.
            using (var form = new FormKabel(list, list2))
            {
                form.ShowDialog();
            }
        }

        private void kabelVerschaltenToolStripButton_Click(object sender, EventArgs e)
        {
            KabelVerschalten();
        }

        private void revKabelVerschaltenToolStripButton_Click(object sender, EventArgs e)
        {
            RevKabelVerschalten();
        }

        /// <summary>
        /// Gesamtverlust wurde vom Benutzer geändert
        /// </summary>
        /// <param name="sender">NumericEditor</param>
        /// <param name="e"></param>
        private void umGesamtverlust_ValueChanged(object sender, EventArgs e)
        {
            // The editor shows percent while the model stores a fraction, so 3 becomes 0.03. The
            // refresh below returns early while _wert is true.
            ModelClass.Instance.ACNetz.Gesamtverlust.Value = Convert.ToDouble(umGesamtverlust.Value) / 100d;
            labelVerlustLeistung.Text = Controller.GesamtVerlustLeistungText;
            KabelInformationenUeberMethodenAktualisieren();
        }

        /// <summary>
        /// TreeView wird geändert, in den aktuellen Kontext wird gewechselt
        /// </summary>
        /// <param name="sender">TreeView</param>
        /// <param name="e"></param>
        private void tree_AfterSelect(object sender, SelectEventArgs e)
        {
            if (_wert) return;
            // Ignores events that leave no selection.
            if (tree.SelectedNodes.Count == 0)
            {
                return;
            }
            //Wechsel des Context
            var n = tree.SelectedNodes[0];
            // Clicking a module field root selects its first cable child instead, because only
            // child nodes carry a cable in Tag.
            if (n.Level == 0) // Root-Level --> 1. Knoten des Levels auswählen
            {
                n.Selected = false;
                n = n.Nodes[0];
                n.Selected = true;
            }

            //Wechsel in den neuen Context
            _aktKabel = (EinKabelToCalculate)n.Tag;
            // Unlike LoadData, which only sets AktMppKabel, this path also sets the controller's
            // current cable. The inverter id is then published before the editors are reloaded.
            Controller.AktKabel = _aktKabel;
            ModelClass.Instance.KabelData.SelectedWRID = _aktKabel.Model.Wechselrichter.WrGuid;  //ID setzen
            KabelDatenLaden();
        }

        /// <summary>
        /// Berechnungsmethode vDE bzw. Berechnungsmethode DIN
        /// </summary>
        /// <param name="sender">RadioBotton</param>
        /// <param name="e"></param>
        private void gesamtverlust_CheckedChanged(object sender, EventArgs e)
        {
            // Both radio buttons share this handler, so one switch can run it twice. Each run
            // reads radioButtonGesamtverlust.Checked, so both runs store the same mode.
            ModelClass.Instance.ACNetz.IsGesamtverlust = radioButtonGesamtverlust.Checked;
            BerechnungsmethodeAnpassen();
            KabelInformationenUeberMethodenAktualisieren();
        }

        private void Cable_Resize(object sender, EventArgs e)
        {
            // CanResize comes from the base page and gates layout passes while resizing is not
            // allowed.
            if (!CanResize) return;
            GuiSchickMachen();
        }

        private void pannelOptionen_SplitterMoved(object sender, SplitterEventArgs e)
        {
            // The radio buttons and loss editor follow the splitter position, so the layout runs
            // again.
            GuiSchickMachen();
        }

        private void pictureBoxHilfe_Click(object sender, EventArgs e)
        {
            // Opens the help topic for the cable boundary conditions through a new
            // ConfigController.
            new ConfigController().ShowHelp(HelpIDs.KabelRandbedingung);
        }

        private void pannelOptionen_Resize(object sender, EventArgs e)
        {
            if (!CanResize) return;
            GuiSchickMachen();
        }

        private void panelAM_Resize(object sender, EventArgs e)
        {
            if (!CanResize) return;
            // Only the schematic is redrawn, at the new picture box size.
            UpdatePlan();
        }

        private void kabelVerschaltenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            KabelVerschalten();
        }

        private void revKabelVerschaltenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            RevKabelVerschalten();
        }

        /// <summary>
        /// Dispose
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container, which owns the context menu, image list and
            // tooltip.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Initialisierung der einzelnen Objekte auf der Oberfläche
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            var resources = new ComponentResourceManager(typeof(ucCable));
            var appearance1 = new Infragistics.Win.Appearance();
            var appearance3 = new Infragistics.Win.Appearance();
            var ultraTreeColumnSet1 = new UltraTreeColumnSet();
            var appearance2 = new Infragistics.Win.Appearance();
            var ultraTreeNodeColumn1 = new UltraTreeNodeColumn();
            var appearance9 = new Infragistics.Win.Appearance();
            var ultraTreeColumnSet2 = new UltraTreeColumnSet();
            var kabelNode1 = new UltraTreeNode();
            var kabelNode4 = new UltraTreeNode();
            var kabelNode7 = new UltraTreeNode();
            var override1 = new Infragistics.Win.UltraWinTree.Override();
            var appearance7 = new Infragistics.Win.Appearance();
            var appearance6 = new Infragistics.Win.Appearance();
            var appearance5 = new Infragistics.Win.Appearance();
            panelConnections = new SplitContainer();
            tree = new Infragistics.Win.UltraWinTree.UltraTree();
            contextMenuStripTree = new ContextMenuStrip(components);
            kabelVerschaltenToolStripMenuItem = new ToolStripMenuItem();
            revKabelVerschaltenToolStripMenuItem = new ToolStripMenuItem();
            toolStripTree = new ToolStrip();
            kopierenTreeToolStripButton = new ToolStripButton();
            einfuegenTreeToolStripButton = new ToolStripButton();
            tableLayoutPanelKabel = new TableLayoutPanel();
            panelKabelOrientationzpannel = new Panel();
            panelConnectionsKopie = new Infragistics.Win.Misc.UltraPanel();
            ultraPictureBoxDiagram = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            toolStripButtonUndo = new ToolStripButton();
            toolStripButtonRedo = new ToolStripButton();
            printToolStripButton = new ToolStripButton();
            toolStripSeparatorKopieren = new ToolStripSeparator();
            calculateToolStripButton = new ToolStripButton();
            images = new ImageList(components);
            toolTip1 = new ToolTip(components);
            panelAM = new TableLayoutPanel();
            ucGroupBoxInfo = new Infragistics.Win.Misc.UltraPanel();
            ultraLabelDiagram = new Label();
            ultraLabelPowerFlowCalculation = new Infragistics.Win.Misc.UltraLabel();
            radioButtonLeistungsfluss = new RadioButton();
            radioButtonGesamtverlust = new RadioButton();
            umGesamtverlust = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            unitLabelGesamtverlust = new Label();
            ultraGroupBoxKabelStrangInformation = new Infragistics.Win.Misc.UltraGroupBox();
            ucGroupBoxKabelStrangInformation = new Infragistics.Win.Misc.UltraPanel();
            labelHilfe = new Label();
            pictureBoxHilfe = new PictureBox();
            labelKabelUebersicht = new Label();
            pictureBoxKabelUebersicht = new PictureBox();
            ultraLabelGesamtverlust = new Label();
            labelVerlustProzent = new Label();
            labelVerlustLeistung = new Label();
            labelVerlustHinweis = new Label();
            ((ISupportInitialize)panelConnections).BeginInit();
            panelConnections.Panel1.SuspendLayout();
            panelConnections.Panel2.SuspendLayout();
            panelConnections.SuspendLayout();
            ((ISupportInitialize)tree).BeginInit();
            contextMenuStripTree.SuspendLayout();
            toolStripTree.SuspendLayout();
            tableLayoutPanelKabel.SuspendLayout();
            panelKabelOrientationzpannel.SuspendLayout();
            ((Control)panelConnectionsKopie).SuspendLayout();
            panelAM.SuspendLayout();
            ((Control)ucGroupBoxInfo.ClientArea).SuspendLayout();
            ((Control)ucGroupBoxInfo).SuspendLayout();
            ((ISupportInitialize)umGesamtverlust).BeginInit();
            ((ISupportInitialize)ultraGroupBoxKabelStrangInformation).BeginInit();
            ((Control)ultraGroupBoxKabelStrangInformation).SuspendLayout();
            ((Control)ucGroupBoxKabelStrangInformation.ClientArea).SuspendLayout();
            ((Control)ucGroupBoxKabelStrangInformation).SuspendLayout();
            ((ISupportInitialize)pictureBoxHilfe).BeginInit();
            ((ISupportInitialize)pictureBoxKabelUebersicht).BeginInit();
            SuspendLayout();
            // 
            // PanelConnections
            // 
            resources.ApplyResources(panelConnections, "PanelConnections");
            panelConnections.BackColor = SystemColors.Control;
            panelConnections.Name = "PanelConnections";
            // 
            // PanelConnections.Panel1
            // 
            panelConnections.Panel1.BackColor = Color.White;
            panelConnections.Panel1.Controls.Add(tree);
            panelConnections.Panel1.Controls.Add(toolStripTree);
            // 
            // PanelConnections.Panel2
            // 
            resources.ApplyResources(panelConnections.Panel2, "panelConnections_Panel2");
            panelConnections.Panel2.BackColor = Color.White;
            panelConnections.Panel2.Controls.Add(tableLayoutPanelKabel);
            panelConnections.SplitterMoved += new SplitterEventHandler(pannelOptionen_SplitterMoved);
            // 
            // tree
            // 
            appearance1.ForeColor = Color.Black;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            tree.Appearance = appearance1;
            tree.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            tree.ColumnSettings.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.None;
            tree.ColumnSettings.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            tree.ColumnSettings.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded4;
            tree.ColumnSettings.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            appearance3.BackColor = Color.White;
            appearance3.BackColor2 = Color.White;
            appearance3.BorderColor = Color.White;
            appearance3.BorderColor2 = Color.White;
            appearance3.BorderColor3DBase = Color.White;
            appearance3.ForeColor = Color.White;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "";
            tree.ColumnSettings.ColumnHeaderAppearance = appearance3;
            appearance2.BorderColor = Color.Transparent;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "";
            ultraTreeColumnSet1.CellAppearance = appearance2;
            ultraTreeColumnSet1.ColumnAutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.AllNodesWithDescendants;
            ultraTreeNodeColumn1.AutoSizeMode = Infragistics.Win.UltraWinTree.ColumnAutoSizeMode.None;
            appearance9.BorderColor = Color.Transparent;
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            resources.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "";
            ultraTreeNodeColumn1.CellAppearance = appearance9;
            ultraTreeNodeColumn1.Key = "SpalteKabel";
            ultraTreeNodeColumn1.LayoutInfo.AllowCellSizing = Infragistics.Win.UltraWinTree.LayoutSizing.None;
            ultraTreeNodeColumn1.LayoutInfo.PreferredCellSize = new Size(200, 0);
            ultraTreeNodeColumn1.MaxLength = 300;
            ultraTreeColumnSet1.Columns.Add(ultraTreeNodeColumn1);
            ultraTreeColumnSet1.Key = "TreeViewSpalten";
            tree.ColumnSettings.ColumnSets.Add(ultraTreeColumnSet1);
            tree.ColumnSettings.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            tree.ColumnSettings.LabelPosition = Infragistics.Win.UltraWinTree.NodeLayoutLabelPosition.None;
            ultraTreeColumnSet2.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeColumnSet2.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            ultraTreeColumnSet2.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            ultraTreeColumnSet2.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            tree.ColumnSettings.RootColumnSet = ultraTreeColumnSet2;
            tree.ColumnSettings.ShowBandNodes = Infragistics.Win.UltraWinTree.ShowBandNodes.Always;
            tree.ColumnSettings.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            tree.ContextMenuStrip = contextMenuStripTree;
            resources.ApplyResources(tree, "tree");
            tree.FullRowSelect = true;
            tree.HideExpansionIndicators = Infragistics.Win.UltraWinTree.HideExpansionIndicators.Never;
            tree.HideSelection = false;
            tree.ImageTransparentColor = Color.Transparent;
            tree.IncludeCollapsedDescendantsOnRangeSelection = Infragistics.Win.DefaultableBoolean.False;
            tree.Name = "tree";
            tree.NodeConnectorColor = SystemColors.ControlDark;
            tree.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Dotted;
            kabelNode1.AllowCellEdit = Infragistics.Win.UltraWinTree.AllowCellEdit.Disabled;
            kabelNode1.LeftImages.Add("arrow-return-270-left");
            resources.ApplyResources(kabelNode1, "kabelNode1");
            kabelNode1.ForceApplyResources = "";
            kabelNode4.LeftImages.Add("BrowserLeer");
            resources.ApplyResources(kabelNode4, "kabelNode4");
            kabelNode4.ForceApplyResources = "";
            kabelNode7.LeftImages.Add(resources.GetObject("kabelNode7.LeftImages"));
            resources.ApplyResources(kabelNode7, "kabelNode7");
            kabelNode7.ForceApplyResources = "";
            tree.Nodes.AddRange(new[] {kabelNode1, kabelNode4, kabelNode7});
            appearance7.ForeColor = Color.Black;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "";
            override1.ActiveNodeAppearance = appearance7;
            override1.BorderStyleNode = Infragistics.Win.UIElementBorderStyle.None;
            override1.CellClickAction = Infragistics.Win.UltraWinTree.CellClickAction.SelectNodeOnly;
            override1.ItemHeight = 20;
            appearance6.ForeColor = Color.Black;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "";
            override1.SelectedNodeAppearance = appearance6;
            tree.Override = override1;
            tree.Scrollable = Infragistics.Win.UltraWinTree.Scrollbar.ShowIfNeeded;
            tree.SelectionBehavior = Infragistics.Win.UltraWinTree.SelectionBehavior.Cell;
            tree.ViewStyle = Infragistics.Win.UltraWinTree.ViewStyle.Grid;
            tree.AfterSelect += new AfterNodeSelectEventHandler(tree_AfterSelect);
            // 
            // contextMenuStripTree
            // 
            contextMenuStripTree.Items.AddRange(new ToolStripItem[] { kabelVerschaltenToolStripMenuItem, revKabelVerschaltenToolStripMenuItem });
            contextMenuStripTree.Name = "contextMenuStripTree";
            resources.ApplyResources(contextMenuStripTree, "contextMenuStripTree");
            // 
            // kabelVerschaltenToolStripMenuItem
            // 
            kabelVerschaltenToolStripMenuItem.Name = "kabelVerschaltenToolStripMenuItem";
            resources.ApplyResources(kabelVerschaltenToolStripMenuItem, "kabelVerschaltenToolStripMenuItem");
            kabelVerschaltenToolStripMenuItem.Click += new EventHandler(kabelVerschaltenToolStripMenuItem_Click);
            // 
            // revKabelVerschaltenToolStripMenuItem
            // 
            revKabelVerschaltenToolStripMenuItem.Name = "revKabelVerschaltenToolStripMenuItem";
            resources.ApplyResources(revKabelVerschaltenToolStripMenuItem, "revKabelVerschaltenToolStripMenuItem");
            revKabelVerschaltenToolStripMenuItem.Click += new EventHandler(revKabelVerschaltenToolStripMenuItem_Click);
            // 
            // toolStripTree
            // 
            toolStripTree.BackColor = Color.White;
            toolStripTree.Items.AddRange(new ToolStripItem[] {kopierenTreeToolStripButton, einfuegenTreeToolStripButton});
            toolStripTree.LayoutStyle = ToolStripLayoutStyle.Flow;
            resources.ApplyResources(toolStripTree, "toolStripTree");
            toolStripTree.Name = "toolStripTree";
            toolStripTree.RenderMode = ToolStripRenderMode.System;
            toolStripTree.TabStop = true;
            // 
            // kopierenTreeToolStripButton
            // 
            kopierenTreeToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            kopierenTreeToolStripButton.Image = Images.kopieren;
            resources.ApplyResources(kopierenTreeToolStripButton, "kopierenTreeToolStripButton");
            kopierenTreeToolStripButton.Name = "kopierenTreeToolStripButton";
            kopierenTreeToolStripButton.Click += new EventHandler(kabelVerschaltenToolStripButton_Click);
            // 
            // einfuegenTreeToolStripButton
            // 
            einfuegenTreeToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            einfuegenTreeToolStripButton.Image = Images.einfuegen;
            resources.ApplyResources(einfuegenTreeToolStripButton, "einfuegenTreeToolStripButton");
            einfuegenTreeToolStripButton.Name = "einfuegenTreeToolStripButton";
            einfuegenTreeToolStripButton.Click += new EventHandler(revKabelVerschaltenToolStripButton_Click);
            // 
            // tableLayoutPanelKabel
            // 
            resources.ApplyResources(tableLayoutPanelKabel, "tableLayoutPanelKabel");
            tableLayoutPanelKabel.Controls.Add(panelKabelOrientationzpannel, 0, 1);
            tableLayoutPanelKabel.Controls.Add(ultraPictureBoxDiagram, 0, 0);
            tableLayoutPanelKabel.Name = "tableLayoutPanelKabel";
            // 
            // panelKabelOrientationzpannel
            // 
            resources.ApplyResources(panelKabelOrientationzpannel, "panelKabelOrientationzpannel");
            panelKabelOrientationzpannel.Controls.Add(panelConnectionsKopie);
            panelKabelOrientationzpannel.Name = "panelKabelOrientationzpannel";
            panelKabelOrientationzpannel.Resize += new EventHandler(pannelOptionen_Resize);
            // 
            // PanelConnectionsKopie
            // 
            resources.ApplyResources(panelConnectionsKopie, "PanelConnectionsKopie");
            panelConnectionsKopie.Name = "PanelConnectionsKopie";
            // 
            // ultraPictureBoxDiagram
            // 
            ultraPictureBoxDiagram.BorderShadowColor = Color.Empty;
            resources.ApplyResources(ultraPictureBoxDiagram, "ultraPictureBoxDiagram");
            ultraPictureBoxDiagram.Name = "ultraPictureBoxDiagram";
            // 
            // toolStripButtonUndo
            // 
            toolStripButtonUndo.DisplayStyle = ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(toolStripButtonUndo, "kabelVerschaltenToolStripButton");
            toolStripButtonUndo.Name = "kabelVerschaltenToolStripButton";
            // 
            // toolStripButtonRedo
            // 
            toolStripButtonRedo.DisplayStyle = ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(toolStripButtonRedo, "revKabelVerschaltenToolStripButton");
            toolStripButtonRedo.Name = "revKabelVerschaltenToolStripButton";
            // 
            // printToolStripButton
            // 
            printToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(printToolStripButton, "kabelShowInformation");
            printToolStripButton.Name = "kabelShowInformation";
            // 
            // toolStripSeparatorKopieren
            // 
            toolStripSeparatorKopieren.Name = "toolStripSeparatorKopieren";
            resources.ApplyResources(toolStripSeparatorKopieren, "toolStripSeparatorKopieren");
            // 
            // calculateToolStripButton
            // 
            calculateToolStripButton.DisplayStyle = ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(calculateToolStripButton, "calculateToolStripButton");
            calculateToolStripButton.Name = "calculateToolStripButton";
            // 
            // images
            // 
            images.ImageStream = ((ImageListStreamer)(resources.GetObject("images.ImageStream")));
            images.TransparentColor = Color.Transparent;
            images.Images.SetKeyName(0, "kabelInfo3.png");
            // 
            // toolTip1
            // 
            toolTip1.AutomaticDelay = 300;
            toolTip1.AutoPopDelay = 20000;
            toolTip1.InitialDelay = 300;
            toolTip1.ReshowDelay = 0;
            toolTip1.ToolTipTitle = "Infotext";
            // 
            // panelAM
            // 
            resources.ApplyResources(panelAM, "panelAM");
            panelAM.Controls.Add(ucGroupBoxInfo, 1, 2);
            panelAM.Controls.Add(ultraGroupBoxKabelStrangInformation, 1, 3);
            panelAM.Controls.Add(ucGroupBoxKabelStrangInformation, 1, 4);
            panelAM.Name = "panelAM";
            panelAM.Resize += new EventHandler(panelAM_Resize);
            // 
            // ucGroupBoxInfo
            // 
            ((Control) ucGroupBoxInfo.ClientArea).Controls.Add(ultraLabelDiagram);
            ((Control) ucGroupBoxInfo.ClientArea).Controls.Add(ultraLabelPowerFlowCalculation);
            ((Control) ucGroupBoxInfo.ClientArea).Controls.Add(radioButtonLeistungsfluss);
            ((Control) ucGroupBoxInfo.ClientArea).Controls.Add(radioButtonGesamtverlust);
            ((Control) ucGroupBoxInfo.ClientArea).Controls.Add(umGesamtverlust);
            ((Control) ucGroupBoxInfo.ClientArea).Controls.Add(unitLabelGesamtverlust);
            resources.ApplyResources(ucGroupBoxInfo, "ucGroupBoxInfo");
            ((Control) ucGroupBoxInfo).Name = "ucGroupBoxInfo";
            // 
            // ultraLabelDiagram
            // 
            resources.ApplyResources(ultraLabelDiagram, "ultraLabelVerlustProzent");
            ultraLabelDiagram.ForeColor = SystemColors.GrayText;
            ultraLabelDiagram.Name = "ultraLabelVerlustProzent";
            // 
            // ultraLabelPowerFlowCalculation
            // 
            resources.ApplyResources(ultraLabelPowerFlowCalculation, "ImUGLeistungsflussberechnung");
            resources.ApplyResources(appearance5, "appearance5");
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            appearance5.ForceApplyResources = "";
            ultraLabelPowerFlowCalculation.Appearance = appearance5;
            ultraLabelPowerFlowCalculation.Name = "ultraLabelPowerFlowCalculation";
            // 
            // radioButtonLeistungsfluss
            // 
            resources.ApplyResources(radioButtonLeistungsfluss, "gesamtVerlustVDE");
            radioButtonLeistungsfluss.Checked = true;
            radioButtonLeistungsfluss.Name = "gesamtVerlustVDE";
            radioButtonLeistungsfluss.TabStop = true;
            radioButtonLeistungsfluss.UseVisualStyleBackColor = true;
            radioButtonLeistungsfluss.CheckedChanged += new EventHandler(gesamtverlust_CheckedChanged);
            // 
            // radioButtonGesamtverlust
            // 
            resources.ApplyResources(radioButtonGesamtverlust, "gesamtVerlustProWR");
            radioButtonGesamtverlust.Name = "gesamtVerlustProWR";
            radioButtonGesamtverlust.UseVisualStyleBackColor = true;
            radioButtonGesamtverlust.CheckedChanged += new EventHandler(gesamtverlust_CheckedChanged);
            // 
            // umGesamtverlust
            // 
            resources.ApplyResources(umGesamtverlust, "umGesamtverlust");
            umGesamtverlust.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            umGesamtverlust.MaskInput = "mask1";
            umGesamtverlust.MaxValue = 100D;
            umGesamtverlust.MinValue = 0D;
            umGesamtverlust.Name = "umGesamtverlust";
            umGesamtverlust.NullText = "nulltext";
            umGesamtverlust.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            umGesamtverlust.PromptChar = ' ';
            umGesamtverlust.ValueChanged += new EventHandler(umGesamtverlust_ValueChanged);
            // 
            // unitLabelGesamtverlust
            // 
            resources.ApplyResources(unitLabelGesamtverlust, "unitLabelGesamtverlust");
            unitLabelGesamtverlust.ForeColor = Color.Black;
            unitLabelGesamtverlust.Name = "unitLabelGesamtverlust";
            // 
            // UltraGroupBoxKabelStrangInformation
            // 
            ultraGroupBoxKabelStrangInformation.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSolid;
            ((Control) ultraGroupBoxKabelStrangInformation).Controls.Add(panelConnections);
            resources.ApplyResources(ultraGroupBoxKabelStrangInformation, "ultraGroupBoxKabelStrangInformation");
            ((Control) ultraGroupBoxKabelStrangInformation).Name = "ultraGroupBoxKabelStrangInformation";
            ((Infragistics.Win.UltraControlBase) ultraGroupBoxKabelStrangInformation).UseAppStyling = false;
            // 
            // ucGroupBoxKabelStrangInformation
            // 
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(labelHilfe);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(pictureBoxHilfe);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(labelKabelUebersicht);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(pictureBoxKabelUebersicht);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(ultraLabelGesamtverlust);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(labelVerlustProzent);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(labelVerlustLeistung);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).Controls.Add(labelVerlustHinweis);
            resources.ApplyResources(ucGroupBoxKabelStrangInformation, "ucGroupBoxKabelStrangInformation");
            ((Control) ucGroupBoxKabelStrangInformation).Name = "ucGroupBoxKabelStrangInformation";
            // 
            // labelHilfe
            // 
            resources.ApplyResources(labelHilfe, "ultraLabelStrang");
            labelHilfe.Name = "ultraLabelStrang";
            //
            // pictureBoxHilfe
            // 
            resources.ApplyResources(pictureBoxHilfe, "ImRIclsRahmenbedingung1");
            pictureBoxHilfe.Cursor = Cursors.Hand;
            pictureBoxHilfe.Name = "ImRIclsRahmenbedingung1";
            pictureBoxHilfe.TabStop = false;
            pictureBoxHilfe.Click += new EventHandler(pictureBoxHilfe_Click);
            // 
            // labelKabelUebersicht
            // 
            resources.ApplyResources(labelKabelUebersicht, "ultraLabelKabel");
            labelKabelUebersicht.Name = "ultraLabelKabel";
            //
            // pictureBoxKabelUebersicht
            // 
            resources.ApplyResources(pictureBoxKabelUebersicht, "ImUGLeistungsflussberechnung");
            pictureBoxKabelUebersicht.Cursor = Cursors.Hand;
            pictureBoxKabelUebersicht.Name = "ImUGLeistungsflussberechnung";
            pictureBoxKabelUebersicht.TabStop = false;
            pictureBoxKabelUebersicht.Click += new EventHandler(ucButtonKosten_OnClick);
            // 
            // ultraLabelGesamtverlust
            // 
            resources.ApplyResources(ultraLabelGesamtverlust, "ultraLabelEigenschaftenKabel");
            ultraLabelGesamtverlust.Name = "ultraLabelEigenschaftenKabel";
            // 
            // labelVerlustProzent
            // 
            resources.ApplyResources(labelVerlustProzent, "unePowerFlowCalculation");
            labelVerlustProzent.Name = "unePowerFlowCalculation";
            // 
            // labelVerlustLeistung
            // 
            resources.ApplyResources(labelVerlustLeistung, "ImUGVerlustKopie");
            labelVerlustLeistung.Name = "ImUGVerlustKopie";
            // 
            // labelVerlustHinweis
            // 
            resources.ApplyResources(labelVerlustHinweis, "ultraLabelGesamtVerlust");
            labelVerlustHinweis.ForeColor = SystemColors.GrayText;
            labelVerlustHinweis.Name = "ultraLabelGesamtVerlust";
            // 
            // Cable
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Dpi;
            BackColor = SystemColors.HighlightText;
            Controls.Add(panelAM);
            Name = "Cable";
            Tag = "Kabel";
            Resize += new EventHandler(Cable_Resize);
            panelConnections.Panel1.ResumeLayout(false);
            panelConnections.Panel1.PerformLayout();
            panelConnections.Panel2.ResumeLayout(false);
            ((ISupportInitialize)panelConnections).EndInit();
            panelConnections.ResumeLayout(false);
            ((ISupportInitialize)tree).EndInit();
            contextMenuStripTree.ResumeLayout(false);
            toolStripTree.ResumeLayout(false);
            toolStripTree.PerformLayout();
            tableLayoutPanelKabel.ResumeLayout(false);
            panelKabelOrientationzpannel.ResumeLayout(false);
            ((Control)panelConnectionsKopie).ResumeLayout(false);
            panelAM.ResumeLayout(false);
            ((Control) ucGroupBoxInfo.ClientArea).ResumeLayout(false);
            ((Control) ucGroupBoxInfo.ClientArea).PerformLayout();
            ((Control) ucGroupBoxInfo).ResumeLayout(false);
            ((ISupportInitialize) umGesamtverlust).EndInit();
            ((ISupportInitialize) ultraGroupBoxKabelStrangInformation).EndInit();
            ((Control) ultraGroupBoxKabelStrangInformation).ResumeLayout(false);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).ResumeLayout(false);
            ((Control) ucGroupBoxKabelStrangInformation.ClientArea).PerformLayout();
            ((Control) ucGroupBoxKabelStrangInformation).ResumeLayout(false);
            ((ISupportInitialize) pictureBoxHilfe).EndInit();
            ((ISupportInitialize) pictureBoxKabelUebersicht).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
        
        #endregion //Methode
    }
}
