/*
 * Shows a dialog that lists computed inverter configurations for a set of module areas, one page
 * at a time, and returns the configuration the user picks. The constructor colours the module-area
 * grid, cleans up the inverter selection and shows a hint until the search button runs the
 * singleton VerschaltungsCalculator. SetDisplayState redraws everything from the shared fields
 * _state, _von, _bis and _selectedIndex: DisplayVs clears the body and rebuilds the page bar, and
 * only in state VsAktuell is the current page drawn as clickable panels. OK or a double-click
 * calls Anzeigen, which stores the selected entry in Verschaltung and saves the page settings to
 * the ini object.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Inverter;
using Infragistics.Win;
using Infragistics.Win.Misc;
using QuareTix.PV.Main.DB;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;


namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    ///  Das Formular stellt die Ergebnisse der Wechselrichterauswahlprozedur dar.
    /// </summary>
    public class FormVerschaltung : Form
    {
        /// <summary>
        /// Decides what the result area shows: KeineVerschaltung before any search has run,
        /// NichtGeladen after AlleVsBerechnen returned false, and VsAktuell when results are drawn.
        /// Any state other than VsAktuell only shows a message label.
        /// </summary>
        private enum Anzeigezustand
        {
            KeineVerschaltung,
            NichtGeladen,
            VsAktuell
        }

        /// <summary>
        /// Colours are given to module areas by position modulo the 17 entries, so the 18th area
        /// (index 17) wraps back to Black. The same colour is used for the grid row and, through
        /// _flaechenFarben, in the configuration boxes.
        /// </summary>
        private readonly Color[] FarbListe = new[]
        {
            Color.Black, Color.DarkOliveGreen, Color.Purple, Color.DeepPink, Color.MediumPurple,
            Color.Orange, Color.CadetBlue, Color.Chocolate, ColorsPV.Instance.HeadersAndDiagram, Color.Aqua,
            Color.Fuchsia,
            Color.DarkGreen, Color.Brown, Color.Blue, Color.DarkOrange, Color.Crimson, Color.DarkGray
        };

        /// <summary>
        /// Shared singleton: page size, tolerance, result count and results persist across
        /// instances of this form.
        /// </summary>
        private readonly VerschaltungsCalculator _calc;
        private readonly ModuleAreaList _modulliste;
        /// <summary>
        /// 1-based inclusive result range of the current page, set only by SetFemRange; _bis is
        /// capped at VsAnzahl.
        /// </summary>
        private int _von;
        private int _bis;
        /// <summary>
        /// Handler delegates assigned in SetDisplayState and handed to headers and boxes so clicks
        /// on nested controls reach this form.
        /// </summary>
        private EventHandler VsClick;
        private EventHandler DoubleClick;
        private List<AutomaticPvSystem> _vsList;
        /// <summary>
        /// Maps each ModulfeldId to its list colour; built before any boxes are drawn, because
        /// every box receives it.
        /// </summary>
        private Dictionary<Guid, Color> _flaechenFarben;
        /// <summary>
        /// Panel currently being filled in SetDisplayState; ZeichneVerschaltungsbox appends to it,
        /// so it must be set first.
        /// </summary>
        private Panel _panel;
        /// <summary>
        /// 1-based position of the highlighted entry within the current page, compared against each
        /// panel's Tag (i + 1).
        /// </summary>
        private int _selectedIndex;
        /// <summary>
        /// False until the user changes the inverter selection via buttonEdit; then passed to
        /// AllInverters for later searches.
        /// </summary>
        private bool _focusCalculation;
        private Anzeigezustand _state;

        private IContainer components = null;
        private TableLayoutPanel mainTableLayoutPanel;
        private Panel buttonPanel;
        private Button cancelButton;
        private Button okButton;
        private TableLayoutPanel tableLayoutPanel;
        private UltraGroupBox ultraGroupBox2;
        private Label label2;
        private Button buttonEdit;
        private LinkLabel linkLabel2;
        private UltraGroupBox ultraGroupBox5;
        private Label label10;
        private UltraGroupBox ultraGroupBox4;
        private Label label8;
        private Label label3;
        private Label label29;
        private Label label24;
        private LinkLabel linkLabel3;
        private LinkLabel linkLabel1;
        private Panel sizeBezogenGroupBox;
        private Label description;
        private UltraButton pfeilLeft;
        private UltraButton pfeilRight;
        private Panel headerPanel;
        private Panel _panelBody;
        private Label label18;
        private Button button1;
        private Label label13;
        private Button helpButton;
        private Label euianzahl;
        private Label label1;
        private UltraGroupBox ultraGroupBox3;


        /// <summary>
        ///  Konstruktor des Formulars FormVerschaltung.
        /// </summary>
        /// <param name="modulliste"></param>
        /// <param name="aRestWrListe"></param>
        public FormVerschaltung(ModuleAreaList modulliste, List<WrObj> aRestWrListe)
        {
            // Designer controls must exist before the colour and visibility settings below touch
            // them.
            InitializeComponent();

            GuiConfig.Instance.ConfigureControls(this);

            _calc = VerschaltungsCalculator.Instance;
            RestWrListe = aRestWrListe;
            _modulliste = modulliste;

            label10.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            label13.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            label18.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            label24.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            label29.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            label8.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            label3.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            ultraGroupBox5.ContentAreaAppearance.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            ultraGroupBox5.ContentAreaAppearance.BorderColor = ColorsPV.Instance.BottomPanelsBordersToolBars;

            // The label is only shown when the AC grid is three-phase.
            label18.Visible = ModelClass.Instance.ACNetz.IsDreiPhasig;
            ultraGroupBox3.BorderStyle = GroupBoxBorderStyle.HeaderLine;
            ultraGroupBox2.BorderStyle = GroupBoxBorderStyle.HeaderLine;

            KeyPreview = true;
            _focusCalculation = false;
            // Builds the module grid and colour map, then shows the hint for state
            // KeineVerschaltung with the default tolerance.
            ZeigeModulliste();
            // The database clean-up runs only here; later selection changes skip it.
            FilterList(true);
        }

        /// <summary>
        /// Eigenschaft soll Ergebnis des Explizitschaltens vom Benutzer aufnehmen
        /// </summary>
        public PvSystem Verschaltung { get; set; }

        /// <summary>
        /// Inverters outside the computed configurations; GetSchieflast adds each candidate to a
        /// copy of this list.
        /// </summary>
        private List<WrObj> RestWrListe { get; set; }

        /// <summary>
        /// Initialisierung der Form
        /// </summary>
        public void Reset()
        {
            // Discards any tolerance chosen in the display options, then shows page 1 in the
            // current state.
            _calc.SetDefaultToleranz();
            UiAnzeigeKonfiguration();
        }


        private void Button1_Click(object sender, EventArgs e)
        {
            // Disabled while the blocking calculation runs and re-enabled afterwards, so a second
            // click cannot start another search.
            button1.Enabled = false;
            // Set before calculating and reverted to NichtGeladen if AlleVsBerechnen reports
            // failure, so the redraw below shows either results or the failure message.
            _state = Anzeigezustand.VsAktuell;
            var form = new FormMessage(IniObj.Instance.LastSelectedInverters.Count, _modulliste.Count);
            form.Show();
            form.BeginFirstStep();
            // Lets the progress form paint before the calculation blocks the UI thread.
            Application.DoEvents();
            if (!_calc.AlleVsBerechnen(_modulliste, new DatabaseWrapper().AllInverters(_focusCalculation, _modulliste), form))
            {
                _state = Anzeigezustand.NichtGeladen;
            }

            UiAnzeigeKonfiguration();
            button1.Enabled = true;
        }

        private void Button2_Click(object sender, EventArgs e)
        {
            // The OK button also carries DialogResult.OK, so the dialog closes after the selection
            // is stored.
            Anzeigen();
        }

        private void ButtonEdit_Click(object sender, EventArgs e)
        {
            var dbWrapper = new DatabaseWrapper();
            var hasChange = dbWrapper.WechselrichterAuswahl(_modulliste);
            // Nothing changes unless the inverter dialog reports a changed selection.
            if (!hasChange) return;
            FilterList(false);
            _focusCalculation = true;
            // Old results no longer match the new selection, so the search hint is shown again
            // until the user searches anew.
            _state = Anzeigezustand.KeineVerschaltung;
            Reset();
        }

        private void HelpButton_Click(object sender, EventArgs e)
        {
            var configController = new ConfigController();
            configController.ShowHelp(HelpIDs.KonfigurationWaehlen);
        }

        private void FormVerschaltung_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            var configController = new ConfigController();
            configController.ShowHelp(HelpIDs.KonfigurationWaehlen);
        }

        /// <summary>
        /// vsIndex is page-relative and indexes _vsList. The copy keeps RestWrListe unchanged while
        /// the candidate's inverters are added for the unbalanced-load calculation.
        /// </summary>
        private SchieflastResult GetSchieflast(int vsIndex)
        {
            var list = new List<WrObj>(RestWrListe);
            list.AddRange(_vsList[vsIndex]);
            var calculator = SchieflastFactory.CreateSchieflast(list);
            return calculator.CalculateSchieflast();
        }

        private void EntferneSeitenLinks()
        {
            // Walks backwards because RemoveAt shifts later indices. Only the page-number links
            // are removed; the description and arrow buttons stay.
            for (var i = sizeBezogenGroupBox.Controls.Count - 1; i >= 0; i--)
            {
                if (sizeBezogenGroupBox.Controls[i] is LinkLabel)
                {
                    var link = sizeBezogenGroupBox.Controls[i];
                    sizeBezogenGroupBox.Controls.RemoveAt(i);
                    link.Dispose();
                }
            }
        }

        /// <summary>
        /// Picks the box type by group size (1, 2 or 3 inverters) and stacks it under the controls
        /// already in _panel. Example: panel height 40 and box height 100 put the box at Top 46 and
        /// grow the panel to 146.
        /// </summary>
        private void ZeichneVerschaltungsbox(IList<WrObj> wrList, AutomaticPvSystem pvSystem)
        {
            AbstractVerschaltungsbox vb = null;
            switch (wrList.Count)
            {
                case 1:
                    vb = new Verschaltungsbox();
                    break;
                case 2:
                    vb = new ZweierVerschaltungsbox();
                    break;
                case 3:
                    vb = new DreierVerschaltungsbox();
                    break;
            }
            vb.ModulFeldFarbe = _flaechenFarben;
            vb.AreaList = _modulliste;
            vb.Verschaltung = pvSystem;
            vb.WRObj1 = wrList[0];
            if (wrList.Count > 1)
            {
                vb.WRObj2 = wrList[1];
            }
            if (wrList.Count > 2)
            {
                vb.WRObj3 = wrList[2];
            }
            vb.VSClickEvent = VsClick;
            vb.DoubleClickEvent = DoubleClick;
            vb.Load();
            vb.Adapt();
            vb.Top = _panel.Height + 6;
            _panel.Height = _panel.Height + 6 + vb.Height;
            _panel.Controls.Add(vb);
        }

        /// <summary>
        /// Receives arrow keys because KeyPreview is set. Down stops at the page's entry count and
        /// Up stops at 1; both then re-highlight and scroll to the entry.
        /// </summary>
        private void ParentForm_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Down)
            {
                if (_vsList != null && _selectedIndex < _vsList.Count) _selectedIndex++;
                FarbeSeite();
            }
            if (e.KeyCode == Keys.Up)
            {
                if (_selectedIndex != 1) _selectedIndex--;
                FarbeSeite();
            }
        }

        private void Pictureoption_Click(object sender, EventArgs e)
        {
            // The sender's Tag is expected to hold the AutomaticPvSystem; the last argument is
            // true when there is only one module area.
            var pictureBox = (PictureBox)sender;
            var form = new FormGuete((AutomaticPvSystem)pictureBox.Tag, _calc.EGuete, _modulliste.Count == 1);
            form.ShowDialog();
        }

        /// <summary>
        /// Converts a 1-based page number into _von/_bis. Example: SeitenAnzahl 10, VsAnzahl 25,
        /// page 3 gives _von 21, _bis min(30, 25) = 25.
        /// </summary>
        private void SetFemRange(int index)
        {
            _bis = Math.Min(index * _calc.SeitenAnzahl, _calc.VsAnzahl);
            _von = index * _calc.SeitenAnzahl - _calc.SeitenAnzahl + 1;
        }

        private void DisplayVs(Anzeigezustand state)
        {
            // alle Panel im Vs Anzeige entfernen
            for (var i = _panelBody.Controls.Count - 1; i >= 0; i--)
            {
                var control = _panelBody.Controls[i];
                _panelBody.Controls.RemoveAt(i);
                control.Dispose();
            }

            // A new page starts at the top of the scroll area.
            _panelBody.VerticalScroll.Value = 0;
            // The default text covers VsAktuell with zero results; the two other states replace it
            // with their own message.
            if (_calc.VsAnzahl == 0 || state != Anzeigezustand.VsAktuell)
            {
                // Hinweismeldung "Es wurde keine Verschaltung berechnet."
                var label = new Label {
                    Text = Resources.RS_EsWurdenKeinePassendenWechselrichterkonfigurationenErmittelt, 
                    Font = GuiConfig.Instance.AlsavexFont, 
                    Width = 700, 
                    Top = 20 };
                if (state == Anzeigezustand.NichtGeladen)
                {
                    label.Text = Resources.RS_Speicher_reicht_nicht_aus;
                }
                if (state == Anzeigezustand.KeineVerschaltung)
                {
                    label.Text = Resources.ErmittelnSieDieWechselrichterkonfigurationenDurchKlickenAufSucheStarten;
                }
                _panelBody.Controls.Add(label);
            }

            // The page bar is rebuilt in every state so it matches the current _von/_bis and
            // result count.
            SortierleisteAnzeigen();
        }

        private void ResetCounter()
        {
            // Back to page 1 with its first entry selected.
            SetFemRange(1);
            _selectedIndex = 1;
        }

        private void Anzeigen()
        {
            // Reloads the current page so _selectedIndex - 1, which is page-relative, indexes the
            // right entry.
            _vsList = _calc.Vergleichen(_von, _bis);

            // With no results Verschaltung keeps its previous value; the ini settings are saved
            // either way.
            if (_vsList.Count > 0)
            {
                Verschaltung = _vsList[_selectedIndex - 1];
                new DatabaseWrapper().LoadVerschaltung(Verschaltung);
            }
            UpdateIni();
        }

        private void LinkLabel2_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            var dlg = new FormVKedit();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                // Redraws the display after the edit dialog confirms; tolerance goes back to its
                // default.
                Reset();
            }
        }

        private void LinkLabel3_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            var dlg = new FormRandbedingungen(_modulliste);
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Reset();
            }
        }
        private void LinkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Dialog is pre-filled with the current page size and tolerance flag.
            var dlg = new FormVsAnzeige {
                AnzahlProSeite = _calc.SeitenAnzahl,
                ImToleranzbereich = _calc.VisibleToleranz
            };
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                _calc.SeitenAnzahl = dlg.AnzahlProSeite;
                _calc.VisibleToleranz = dlg.ImToleranzbereich;
                _calc.SetVisibleToleranz(_calc.VisibleToleranz);
                // Uses ResetCounter and SetDisplayState instead of Reset, because Reset would
                // restore the default tolerance that was just chosen.
                ResetCounter();
                SetDisplayState();
            }
        }

        private void Page_Click(object sender, LinkLabelLinkClickedEventArgs e)
        {
            var linkLabel = (LinkLabel)sender;
            // Each page link's text is its page number.
            SetDisplayPage(Convert.ToInt32(linkLabel.Text));
        }

        private void ZeigeModulliste()
        {
            FlaechenbezogenAktualisieren();
            _state = Anzeigezustand.KeineVerschaltung;
            Reset();
        }

        private void FlaechenbezogenAktualisieren()
        {
            // Clears the box so repeated calls do not stack old grids.
            ultraGroupBox3.Controls.Clear();
            var head = new Panel { Height = 16 };
            var mf = new Label {
                Text = _modulliste.Count > 1 ? Resources.RS_Modulflaechen : Resources.RS_Modulflaeche, 
                AutoSize = true
            };
            head.Controls.Add(mf);
            var head2 = new Panel { Height = 1, BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars };
            var flaechenBezogenUltraGrid = new ModulFlaechenGrid();
            flaechenBezogenUltraGrid.FillList(_modulliste);
            flaechenBezogenUltraGrid.Columns[1].ReadOnly = true;
            // Sizes table row 1 to fit exactly: header height plus grid height plus 8 pixels.
            tableLayoutPanel.RowStyles[1].Height = head.Height + flaechenBezogenUltraGrid.Height + 8;
            ultraGroupBox3.Controls.Add(head2);
            ultraGroupBox3.Controls.Add(flaechenBezogenUltraGrid);
            // Added last, so with Dock Top the header docks first and sits above the grid.
            ultraGroupBox3.Controls.Add(head);
            head.Dock = DockStyle.Top;
            flaechenBezogenUltraGrid.Dock = DockStyle.Top;
            head2.Dock = DockStyle.Bottom;
            _flaechenFarben = new Dictionary<Guid, Color>();
            for (var i = 0; i < _modulliste.Count; i++)
            {
                var colorIndex = i % FarbListe.Length;
                flaechenBezogenUltraGrid.Rows[i].DefaultCellStyle.ForeColor = FarbListe[colorIndex];
                // Dictionary.Add throws if two areas share a ModulfeldId.
                _flaechenFarben.Add(_modulliste[i].ModulfeldId, FarbListe[colorIndex]);
            }
        }



        private void SetDisplayPage(int newPosition)
        {
            SetFemRange(newPosition);
            SetDisplayState();
        }

        private void SetDisplayState()
        {
            DisplayVs(_state);
            // Only current results are drawn; other states keep the message placed by DisplayVs.
            if (_state != Anzeigezustand.VsAktuell) return;

            Cursor = ColorsPV.Instance.GardazoWaitCursor;
            _panelBody.SuspendLayout();

            // Fetches only the entries from _von to _bis, so loop index i is page-relative.
            _vsList = _calc.Vergleichen(_von, _bis);
            var yleft = 10;
            for (var i = 0; i < _vsList.Count; i++)
            {
                // VsBox_VsClick climbs the parent chain to this name to find the entry's panel.
                _panel = new Panel {
                    Name = "pAreaAll"
                };
                VsClick = VsBox_VsClick;
                DoubleClick = VsBox_DoubleClick;
                _panel.Click += VsClick;
                _panel.DoubleClick += DoubleClick;
                _panel.Width = _panelBody.Width - 20;
                // 1-based page position, matched by FarbeSeite and VsBox_VsClick against
                // _selectedIndex.
                _panel.Tag = i + 1;
                var sl = GetSchieflast(i);
                var pvSystem = _vsList[i];
                var deratingFactor = new DeratingCalculator(pvSystem, _modulliste.AreaList(pvSystem.ConnectedModulAreaIDs)).MinimumDeratingFactor();
                var header = new HeaderBox(pvSystem, deratingFactor);
                if (_calc.EGuete == null)
                {
                    header.KeineGueteBerechnet = true;
                }
                else
                {
                    // Score as a fraction of the maximum; the factor 1.0 forces floating-point
                    // division, e.g. 45 points of 60 gives 0.75 instead of 0.
                    header.Guete = _vsList[i].Punkte * 1.0 / _calc.EGuete.MaxPoints;
                    header.HoverEvent = Pictureoption_Click;
                }
                header.ClickEvent = VsClick;
                header.DoubleClickEvent = DoubleClick;
                header.Schieflast = sl.Schieflast;
                header.IsRed = sl.SchieflastUeberschritten;
                header.IsSchieflast = !sl.KeineSchieflastBerechnet;
                _panel.Controls.Add(header);
                _panel.Height = header.Height;
                // One box per group of identical inverters, each stacked under the previous one
                // inside _panel.
                foreach (var sameInvertergroup in pvSystem.SameInverters)
                {
                    ZeichneVerschaltungsbox(sameInvertergroup.ToList(), pvSystem);
                }

                #region vertikalen Abstand

                // Adds a 4-pixel bottom margin; the body panel grows if this entry would reach
                // past its current height.
                _panel.Height = _panel.Height + 4;

                if (yleft + _panel.Height > _panelBody.Height)
                {
                    _panelBody.Height = _panelBody.Height + _panel.Height;
                }

                #endregion

                _panel.Top = yleft;
                // Panels are spaced 26 pixels apart. Example: first panel at Top 10 with height
                // 200 puts the next one at 236.
                yleft = yleft + _panel.Height + 26;
                _panelBody.Controls.Add(_panel);
            }
            // Highlights the entry at _selectedIndex once all panels exist.
            FarbeSeite();
            _panelBody.ResumeLayout(true);
            Cursor = Cursors.Default;
            _panelBody.Focus();
        }

        private void VsBox_VsClick(object sender, EventArgs e)
        {
            var ctrl = (Control)sender;
            // Clicks may come from nested header or box controls, so the loop walks up to the
            // enclosing entry panel.
            while (ctrl.Name != "pAreaAll")
            {
                ctrl = ctrl.Parent;
            }
            _selectedIndex = Convert.ToInt32(ctrl.Tag);
            FarbeSeite();
        }

        private void VsBox_DoubleClick(object sender, EventArgs e)
        {
            // Stores the entry at the current _selectedIndex, then closes the dialog with OK.
            Anzeigen();
            DialogResult = DialogResult.OK;
            Close();
        }

        private void FarbeSeite()
        {
            // Only Panels carry an entry Tag; the message label is skipped.
            foreach (Control control in _panelBody.Controls)
            {
                if (control is Panel)
                {
                    if (Convert.ToInt32(control.Tag) == _selectedIndex)
                    {
                        control.BackColor = ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;
                        // A white highlight colour is replaced by light grey (242, 242, 242), so
                        // the selection is not drawn in plain white.
                        if (control.BackColor.ToArgb() == Color.White.ToArgb())
                        {
                            control.BackColor = Color.FromArgb(242, 242, 242);
                        }
                        // Keeps the highlighted entry visible when it is moved by keyboard.
                        _panelBody.ScrollControlIntoView(control);
                    }
                    else
                    {
                        control.BackColor = ColorsPV.Instance.BackGround;
                    }
                }
            }
        }

        private void FilterList(bool withDbFilter)
        {
            #region Entferne alte Wechselrichter

            // Alle WR rauslöschen, welche nicht im modification 
            // vorhanden sind und in die Datenbank noch nie gespeichert wurde
            // der komplette ini Eintrag wird gelöscht

            if (withDbFilter)
            {
                // Removes selected inverters that no longer exist, then filters the selection
                // against the module areas.
                var dbWrapper = new DatabaseWrapper();
                dbWrapper.SelectedInvertersStillExists();
                dbWrapper.FilterList(_modulliste);
            }
            #endregion

            // Counts only entries flagged true in the stored selection.
            var selectedInverters = IniObj.Instance.LastSelectedInverters.Where(anID => anID.Value).ToList();
            var word = Resources.RS_WechselrichterPlural;
            if (selectedInverters.Count < 2)
            {
                word = Resources.RS_WechselrichterPlural;
            }
            euianzahl.Text = string.Format(Resources.RS_RW_wurde_ausgewaehlt, selectedInverters.Count, word);
        }

        private void SetVon(object sender, EventArgs e)
        {
            // Goes to the page before the one holding _von. Example: SeitenAnzahl 10, _von 21
            // gives (21 + 9) / 10 - 1 = 2. The left arrow is disabled on page 1.
            SetDisplayPage((_von + _calc.SeitenAnzahl - 1) / _calc.SeitenAnzahl - 1);
        }

        private void SetBis(object sender, EventArgs e)
        {
            // Goes to the page after _bis. Example: _bis 20, SeitenAnzahl 10 gives page 3. The
            // right arrow is disabled once _bis equals VsAnzahl.
            SetDisplayPage(_bis / _calc.SeitenAnzahl + 1);
        }

        private void SortierleisteAnzeigen()
        {   
            EntferneSeitenLinks();

            #region Label beschriften

            // The last three characters of the formatted text are cut off before it is placed in
            // the description.
            var excludedLabelText = string.Format(Resources.FormVerschaltung_SortierleisteAnzeigen_wurden_von_der_Berechnung_ausgeschlossen, _calc.VsAnzahl);
            // remove last three symbols
            excludedLabelText = excludedLabelText.Remove(excludedLabelText.Length - 3);
            description.Text = string.Format(Resources.FormVerschaltung_SortierleisteAnzeigen_1, Resources.RS_Verschaltung, _von, _bis, Resources.RS_Von, excludedLabelText);

            #endregion

            // Zero-based block of ten pages holding the current page. Example: SeitenAnzahl 10,
            // _von 121 gives ceil(120 / 10) = 12, then floor(12 / 10) = 1, so links 11 to 20 are
            // shown.
            var currentPageNumber = Convert.ToInt32(Math.Floor(Math.Ceiling((_von - 1) * 1.0 / _calc.SeitenAnzahl) / 10));
            // Total pages, rounded up: 25 results at 10 per page give 3.
            var lastPageNumber = Convert.ToInt32(Math.Ceiling(_calc.VsAnzahl * 1.0 / _calc.SeitenAnzahl));
            var index = 0;
            // 10 Seitenzahlen als Links zeigen
            for (var i = 1 + currentPageNumber * 10; i <= Math.Min(10 + currentPageNumber * 10, lastPageNumber); i++)
            {
                var linkLabel = new LinkLabel {
                    Text = i.ToString(), 
                    Font = GuiConfig.Instance.AlsavexFont, 
                    VisitedLinkColor = ColorsPV.Instance.HeadersAndDiagram,
                    Left = 40 + 26 * index, 
                    Top = 10, 
                    Width = 26, 
                    Visible = _calc.VsAnzahl != 0
                };
                // The link for the page containing _von is drawn in red as the current page.
                linkLabel.LinkColor = ((_von + _calc.SeitenAnzahl - 1) / _calc.SeitenAnzahl).ToString() == linkLabel.Text ? ColorsPV.Instance.RedFont : ColorsPV.Instance.HeadersAndDiagram;
                linkLabel.LinkClicked += Page_Click;
                sizeBezogenGroupBox.Controls.Add(linkLabel);
                index++;
            }

            # region Pfeil auf der Sortierleiste nach links und rechts

            // Puts the right arrow just after the last page link; the links start at x = 40 and
            // are 26 pixels apart.
            pfeilRight.Left = 44 + 26 * index;
            pfeilLeft.Enabled = _von != 1;
            pfeilRight.Enabled = _bis != _calc.VsAnzahl;
            pfeilLeft.Visible = _calc.VsAnzahl != 0;
            pfeilRight.Visible = _calc.VsAnzahl != 0;
            description.Visible = _calc.VsAnzahl != 0;

            # endregion

            //Aktualisieren der Sortierleiste
            sizeBezogenGroupBox.Refresh();
        }

        private void UiAnzeigeKonfiguration()
        {
            // Every full refresh starts again at page 1.
            ResetCounter();
            SetDisplayState();
        }

        private void UpdateIni()
        {
            // Persists page size and tolerance flag; Anzeigen calls this whenever a selection is
            // accepted.
            IniObj.Instance.AnzahlVsProSeite = _calc.SeitenAnzahl;
            IniObj.Instance.IsToleranz = _calc.VisibleToleranz;
            IniObj.Instance.Save();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer component container only on explicit disposal.
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. It wires OK to Button2_Click with DialogResult.OK, Cancel with
        /// DialogResult.Cancel, the arrow buttons to SetVon and SetBis, the search button to
        /// Button1_Click, and the form's KeyUp to ParentForm_KeyUp.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager(typeof(FormVerschaltung));
            var appearance1 = new Infragistics.Win.Appearance();
            var appearance2 = new Infragistics.Win.Appearance();
            var appearance3 = new Infragistics.Win.Appearance();
            var appearance4 = new Infragistics.Win.Appearance();
            var appearance5 = new Infragistics.Win.Appearance();
            var appearance6 = new Infragistics.Win.Appearance();
            var appearance7 = new Infragistics.Win.Appearance();
            var appearance8 = new Infragistics.Win.Appearance();
            mainTableLayoutPanel = new TableLayoutPanel();
            buttonPanel = new Panel();
            helpButton = new Button();
            cancelButton = new Button();
            okButton = new Button();
            tableLayoutPanel = new TableLayoutPanel();
            ultraGroupBox2 = new UltraGroupBox();
            label1 = new Label();
            euianzahl = new Label();
            button1 = new Button();
            linkLabel1 = new LinkLabel();
            linkLabel3 = new LinkLabel();
            linkLabel2 = new LinkLabel();
            buttonEdit = new Button();
            label2 = new Label();
            sizeBezogenGroupBox = new Panel();
            description = new Label();
            pfeilLeft = new UltraButton();
            pfeilRight = new UltraButton();
            headerPanel = new Panel();
            ultraGroupBox4 = new UltraGroupBox();
            label8 = new Label();
            label3 = new Label();
            label29 = new Label();
            label24 = new Label();
            ultraGroupBox5 = new UltraGroupBox();
            label13 = new Label();
            label18 = new Label();
            label10 = new Label();
            _panelBody = new Panel();
            ultraGroupBox3 = new UltraGroupBox();
            mainTableLayoutPanel.SuspendLayout();
            buttonPanel.SuspendLayout();
            tableLayoutPanel.SuspendLayout();
            ((ISupportInitialize)ultraGroupBox2).BeginInit();
            ultraGroupBox2.SuspendLayout();
            sizeBezogenGroupBox.SuspendLayout();
            headerPanel.SuspendLayout();
            ((ISupportInitialize)ultraGroupBox4).BeginInit();
            ultraGroupBox4.SuspendLayout();
            ((ISupportInitialize)ultraGroupBox5).BeginInit();
            ultraGroupBox5.SuspendLayout();
            ((ISupportInitialize)ultraGroupBox3).BeginInit();
            SuspendLayout();
            // 
            // mainTableLayoutPanel
            // 
            mainTableLayoutPanel.BackColor = Color.Transparent;
            resources.ApplyResources(mainTableLayoutPanel, "mainTableLayoutPanel");
            mainTableLayoutPanel.Controls.Add(buttonPanel, 0, 1);
            mainTableLayoutPanel.Controls.Add(tableLayoutPanel, 0, 0);
            mainTableLayoutPanel.Name = "mainTableLayoutPanel";
            // 
            // buttonPanel
            // 
            buttonPanel.Controls.Add(helpButton);
            buttonPanel.Controls.Add(cancelButton);
            buttonPanel.Controls.Add(okButton);
            resources.ApplyResources(buttonPanel, "buttonPanel");
            buttonPanel.Name = "buttonPanel";
            // 
            // helpButton
            // 
            resources.ApplyResources(helpButton, "helpButton");
            helpButton.Image = Images.help;
            helpButton.Name = "helpButton";
            helpButton.UseVisualStyleBackColor = true;
            helpButton.Click += HelpButton_Click;
            helpButton.HelpRequested += FormVerschaltung_HelpRequested;
            // 
            // cancelButton
            // 
            resources.ApplyResources(cancelButton, "cancelButton");
            cancelButton.DialogResult = DialogResult.Cancel;
            cancelButton.Name = "cancelButton";
            cancelButton.UseVisualStyleBackColor = true;
            // 
            // okButton
            // 
            resources.ApplyResources(okButton, "okButton");
            okButton.DialogResult = DialogResult.OK;
            okButton.Name = "okButton";
            okButton.UseVisualStyleBackColor = true;
            okButton.Click += Button2_Click;
            // 
            // tableLayoutPanel
            // 
            resources.ApplyResources(tableLayoutPanel, "tableLayoutPanel");
            tableLayoutPanel.Controls.Add(ultraGroupBox2, 0, 0);
            tableLayoutPanel.Controls.Add(sizeBezogenGroupBox, 0, 4);
            tableLayoutPanel.Controls.Add(headerPanel, 0, 2);
            tableLayoutPanel.Controls.Add(_panelBody, 0, 3);
            tableLayoutPanel.Controls.Add(ultraGroupBox3, 0, 1);
            tableLayoutPanel.Name = "tableLayoutPanel";
            // 
            // ultraGroupBox2
            // 
            ultraGroupBox2.BorderStyle = GroupBoxBorderStyle.HeaderLine;
            ultraGroupBox2.Controls.Add(label1);
            ultraGroupBox2.Controls.Add(euianzahl);
            ultraGroupBox2.Controls.Add(button1);
            ultraGroupBox2.Controls.Add(linkLabel1);
            ultraGroupBox2.Controls.Add(linkLabel3);
            ultraGroupBox2.Controls.Add(linkLabel2);
            ultraGroupBox2.Controls.Add(buttonEdit);
            ultraGroupBox2.Controls.Add(label2);
            resources.ApplyResources(ultraGroupBox2, "ultraGroupBox2");
            ultraGroupBox2.Name = "ultraGroupBox2";
            // 
            // label1
            // 
            resources.ApplyResources(label1, "label1");
            label1.Name = "label1";
            // 
            // euianzahl
            // 
            resources.ApplyResources(euianzahl, "euianzahl");
            euianzahl.ForeColor = SystemColors.ControlDarkDark;
            euianzahl.Name = "euianzahl";
            // 
            // button1
            // 
            resources.ApplyResources(button1, "button1");
            button1.Name = "button1";
            button1.UseVisualStyleBackColor = true;
            button1.Click += Button1_Click;
            // 
            // linkLabel1
            // 
            resources.ApplyResources(linkLabel1, "linkLabel1");
            linkLabel1.Name = "linkLabel1";
            linkLabel1.TabStop = true;
            linkLabel1.LinkClicked += LinkLabel1_LinkClicked;
            // 
            // linkLabel3
            // 
            resources.ApplyResources(linkLabel3, "linkLabel3");
            linkLabel3.Name = "linkLabel3";
            linkLabel3.TabStop = true;
            linkLabel3.LinkClicked += LinkLabel3_LinkClicked;
            // 
            // linkLabel2
            // 
            resources.ApplyResources(linkLabel2, "linkLabel2");
            linkLabel2.Name = "linkLabel2";
            linkLabel2.TabStop = true;
            linkLabel2.LinkClicked += LinkLabel2_LinkClicked;
            // 
            // buttonEdit
            // 
            resources.ApplyResources(buttonEdit, "buttonEdit");
            buttonEdit.Name = "buttonEdit";
            buttonEdit.UseVisualStyleBackColor = true;
            buttonEdit.Click += ButtonEdit_Click;
            // 
            // label2
            // 
            resources.ApplyResources(label2, "label2");
            label2.Name = "label2";
            // 
            // sizeBezogenGroupBox
            // 
            sizeBezogenGroupBox.Controls.Add(description);
            sizeBezogenGroupBox.Controls.Add(pfeilLeft);
            sizeBezogenGroupBox.Controls.Add(pfeilRight);
            resources.ApplyResources(sizeBezogenGroupBox, "sizeBezogenGroupBox");
            sizeBezogenGroupBox.Name = "sizeBezogenGroupBox";
            // 
            // description
            // 
            resources.ApplyResources(description, "description");
            description.Name = "description";
            // 
            // pfeilLeft
            // 
            appearance1.Image = resources.GetObject("appearance1.Image");
            appearance1.ImageBackgroundStyle = ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|Image";
            pfeilLeft.Appearance = appearance1;
            pfeilLeft.ButtonStyle = UIElementButtonStyle.Borderless;
            pfeilLeft.Cursor = Cursors.Hand;
            appearance2.BorderColor = Color.Transparent;
            appearance2.Image = resources.GetObject("appearance2.Image");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|Image";
            pfeilLeft.HotTrackAppearance = appearance2;
            resources.ApplyResources(pfeilLeft, "pfeilLeft");
            pfeilLeft.Name = "pfeilLeft";
            appearance3.BorderColor = Color.Transparent;
            appearance3.Image = resources.GetObject("appearance3.Image");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|Image";
            pfeilLeft.PressedAppearance = appearance3;
            pfeilLeft.ShowFocusRect = false;
            pfeilLeft.ShowOutline = false;
            pfeilLeft.UseOsThemes = DefaultableBoolean.False;
            pfeilLeft.Click += SetVon;
            // 
            // pfeilRight
            // 
            appearance4.BorderColor = Color.FromArgb(224, 224, 224);
            appearance4.Image = resources.GetObject("appearance4.Image");
            appearance4.ImageBackgroundStyle = ImageBackgroundStyle.Centered;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData|Image";
            pfeilRight.Appearance = appearance4;
            pfeilRight.ButtonStyle = UIElementButtonStyle.Borderless;
            pfeilRight.Cursor = Cursors.Hand;
            appearance5.BorderColor = Color.Transparent;
            appearance5.Image = resources.GetObject("appearance5.Image");
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData|Image";
            pfeilRight.HotTrackAppearance = appearance5;
            resources.ApplyResources(pfeilRight, "pfeilRight");
            pfeilRight.Name = "pfeilRight";
            appearance6.BorderColor = Color.Transparent;
            appearance6.Image = resources.GetObject("appearance6.Image");
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData|Image";
            pfeilRight.PressedAppearance = appearance6;
            pfeilRight.ShowFocusRect = false;
            pfeilRight.ShowOutline = false;
            pfeilRight.UseOsThemes = DefaultableBoolean.False;
            pfeilRight.Click += SetBis;
            // 
            // headerPanel
            // 
            headerPanel.Controls.Add(ultraGroupBox4);
            headerPanel.Controls.Add(ultraGroupBox5);
            resources.ApplyResources(headerPanel, "headerPanel");
            headerPanel.Name = "headerPanel";
            // 
            // ultraGroupBox4
            // 
            ultraGroupBox4.BorderStyle = GroupBoxBorderStyle.None;
            ultraGroupBox4.Controls.Add(label8);
            ultraGroupBox4.Controls.Add(label3);
            ultraGroupBox4.Controls.Add(label29);
            ultraGroupBox4.Controls.Add(label24);
            resources.ApplyResources(ultraGroupBox4, "ultraGroupBox4");
            ultraGroupBox4.Name = "ultraGroupBox4";
            // 
            // label8
            // 
            resources.ApplyResources(label8, "label8");
            label8.Name = "label8";
            // 
            // label3
            // 
            resources.ApplyResources(label3, "label3");
            label3.Name = "label3";
            // 
            // label29
            // 
            resources.ApplyResources(label29, "label29");
            label29.Name = "label29";
            // 
            // label24
            // 
            resources.ApplyResources(label24, "label24");
            label24.Name = "label24";
            // 
            // ultraGroupBox5
            // 
            appearance7.BackColor = Color.Transparent;
            appearance7.BackColor2 = Color.White;
            appearance7.BorderColor = Color.Transparent;
            appearance7.ForeColor = Color.Transparent;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData|";
            ultraGroupBox5.Appearance = appearance7;
            ultraGroupBox5.BorderStyle = GroupBoxBorderStyle.None;
            appearance8.BackColor = Color.Transparent;
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "FontData|";
            ultraGroupBox5.ContentAreaAppearance = appearance8;
            ultraGroupBox5.Controls.Add(label13);
            ultraGroupBox5.Controls.Add(label18);
            ultraGroupBox5.Controls.Add(label10);
            ultraGroupBox5.ForeColor = SystemColors.ControlText;
            resources.ApplyResources(ultraGroupBox5, "ultraGroupBox5");
            ultraGroupBox5.Name = "ultraGroupBox5";
            // 
            // label13
            // 
            resources.ApplyResources(label13, "label13");
            label13.Name = "label13";
            // 
            // label18
            // 
            resources.ApplyResources(label18, "label18");
            label18.Name = "label18";
            // 
            // label10
            // 
            resources.ApplyResources(label10, "label10");
            label10.Name = "label10";
            // 
            // _panelBody
            // 
            resources.ApplyResources(_panelBody, "_panelBody");
            _panelBody.CausesValidation = false;
            _panelBody.Name = "_panelBody";
            // 
            // ultraGroupBox3
            // 
            ultraGroupBox3.BorderStyle = GroupBoxBorderStyle.HeaderLine;
            resources.ApplyResources(ultraGroupBox3, "ultraGroupBox3");
            ultraGroupBox3.Name = "ultraGroupBox3";
            // 
            // FormVerschaltung
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            AutoValidate = AutoValidate.EnablePreventFocusChange;
            Controls.Add(mainTableLayoutPanel);
            KeyPreview = true;
            Name = "FormVerschaltung";
            ShowIcon = false;
            HelpRequested += FormVerschaltung_HelpRequested;
            KeyUp += ParentForm_KeyUp;
            mainTableLayoutPanel.ResumeLayout(false);
            buttonPanel.ResumeLayout(false);
            tableLayoutPanel.ResumeLayout(false);
            ((ISupportInitialize)ultraGroupBox2).EndInit();
            ultraGroupBox2.ResumeLayout(false);
            ultraGroupBox2.PerformLayout();
            sizeBezogenGroupBox.ResumeLayout(false);
            sizeBezogenGroupBox.PerformLayout();
            headerPanel.ResumeLayout(false);
            ((ISupportInitialize)ultraGroupBox4).EndInit();
            ultraGroupBox4.ResumeLayout(false);
            ultraGroupBox4.PerformLayout();
            ((ISupportInitialize)ultraGroupBox5).EndInit();
            ultraGroupBox5.ResumeLayout(false);
            ultraGroupBox5.PerformLayout();
            ((ISupportInitialize)ultraGroupBox3).EndInit();
            ResumeLayout(false);
        }
    }
}
