/*
 * Shows and edits the inverter interconnection limits in a two-tab dialog: the dimensioning
 * factor, the MPP voltage and inverter current bars, and the temperature, unbalanced-load and
 * maximum system voltage settings. The constructor builds the designer controls, then Init adds
 * the bar and two-value panels, then Ergebnis_Ausgeben fills every control from a
 * VerschaltungsGrenzen container. Edits stay in the controls until OK, where SpeicherSettings
 * copies them into the shared ModelClass limits. Save-as-default copies them into a fresh
 * container for DefaultValuesWriter, and load-default shows loaded values without touching the
 * model. The _isInitialsitionActive flag keeps the NEC checkbox handler from recalculating
 * temperatures while values are being loaded.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Units;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;
using Infragistics.Win.Misc;
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.GUI {
    /// <summary>
    ///     Anzeige des Detaildialogs für die Verschaltungsgrenzen
    /// </summary>
    public class FormRandbedingungen : Form
    {
        #region BalkenVariablen

        /// <summary>
        ///     Balken für den Dim-Faktor
        /// </summary>
        BalkenVierZahlen _balkenDimFaktor;

        /// <summary>
        ///     Balken für max u_mpp
        /// </summary>
        BalkenZweiZahlen _balkenMaxMppU;

        /// <summary>
        ///     Balken für max I_WR
        /// </summary>
        BalkenZweiZahlen _balkenMaxIwr;

        /// <summary>
        ///     Balken für min u_mpp
        /// </summary>
        BalkenZweiZahlen _balkenMinMppU;

        #endregion

        /// <summary>
        ///     Gibt an, ob die Anzeige gerade initialisiert wird
        /// </summary>
        private bool _isInitialsitionActive;

        #region temp Variablen

        /// <summary>
        ///     Min-Max-Werte für den GMinMppU
        /// </summary>
        private PanelZweiWerte _gMinMppU;

        /// <summary>
        ///     Min-Max-Werte für den GMaxMppU
        /// </summary>
        private PanelZweiWerte _gMaxMppU;

        /// <summary>
        ///     Min-Max-Werte für den GLeerU
        /// </summary>
        private PanelZweiWerte _gLeerU;

        /// <summary>
        ///     Aktuelle Daten Modulliste
        /// </summary>
        private ModuleAreaList _moduleAreaList;
        #endregion

        #region User Interfaces für den Dimensionierungsfaktor
        
        /// <summary>
        ///     Dimensionierungsfaktor neu berechnen und anzeigen
        /// </summary>
        private void DimensionierungsfaktorBerechnenbtnClick(object sender, EventArgs e)
        {
            // This handler is also wired to check_DimFaktorBerechnen.CheckedChanged, so toggling
            // that box recomputes and redraws the bar. It works on a fresh container built from
            // the controls, so the model's stored limits stay unchanged until OK.
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            var temp = new VerschaltungsGrenzen();
            ControlZuVerschaltungsgrenzen(temp);
            DimensionierungsfaktorBerechnen.Recalculate(temp, _moduleAreaList);
            DimFaktorDarstellung(temp);
            Cursor.Current = Cursors.Default;
        }

        #endregion
        #region Allgemeine Methoden
        /// <summary>
        /// Shared by the recompute handler and SpeicherSettings, so the dimensioning bar and its
        /// checkbox reach both paths through this one mapping. It reads only _balkenDimFaktor,
        /// which must already exist, so it cannot run before Init.
        /// </summary>
        private void ControlZuVerschaltungsgrenzen(VerschaltungsGrenzen verschaltungsGrenzen)
        {
            verschaltungsGrenzen.AbsMinDimFaktor.ValueGui = _balkenDimFaktor.AbsMin;
            verschaltungsGrenzen.RelMinDimFaktor.ValueGui = _balkenDimFaktor.RelMin;
            verschaltungsGrenzen.RelMaxDimFaktor.ValueGui = _balkenDimFaktor.RelMax;
            verschaltungsGrenzen.AbsMaxDimFaktor.ValueGui = _balkenDimFaktor.AbsMax;
            verschaltungsGrenzen.IstDimFaktorBerechnen = check_DimFaktorBerechnen.Checked;
        }

        /// <summary>
        ///     Information, die der User im <see cref="FormRandbedingungen" /> angibt
        /// </summary>
        /// <param name="eingabe">Wertecontainer, wo die aktuellen Eingabewert dem Programm zur Verfügung gestellt werden</param>
        /// <param name="netz">Energietechnische Daten, wo die Eingabewert dem Programm zur Verfügung gestellt werden</param>
        private void SpeicherSettings(VerschaltungsGrenzen eingabe, ACNetzModel netz)
        {
            ControlZuVerschaltungsgrenzen(eingabe);
            eingabe.RelMaxMppUFaktor.ValueGui = _balkenMaxMppU.RelVal;
            eingabe.AbsMaxMppUFaktor.ValueGui = _balkenMaxMppU.AbsVal;
            eingabe.RelMinMppUFaktor.ValueGui = _balkenMinMppU.RelVal;
            eingabe.AbsMinMppUFaktor.ValueGui = _balkenMinMppU.AbsVal;
            eingabe.RelMaxIwr.ValueGui = _balkenMaxIwr.RelVal;
            eingabe.AbsMaxIwr.ValueGui = _balkenMaxIwr.AbsVal;
            eingabe.GMinMppU.Value = _gMinMppU.Value1;
            eingabe.TminMppU.ValueGui = _gMinMppU.Value2;
            eingabe.MaxSystemSpannung.Value = Convert.ToDouble(num_MaxSystemSpannung.Value);
            eingabe.IstMaxSystemSpannung = check_MaxSystemSpannung.Checked;
            eingabe.GMaxMppU.Value = _gMaxMppU.Value1;
            eingabe.TmaxMppU.ValueGui = _gMaxMppU.Value2;
            eingabe.GMaxMppU.Value = _gMaxMppU.Value1;
            eingabe.TmaxMppU.ValueGui = _gMaxMppU.Value2;
            eingabe.GLeerU.Value = _gLeerU.Value1;
            eingabe.TleerU.ValueGui = _gLeerU.Value2;
            eingabe.IstSchieflast = check_Schieflast.Checked;
            eingabe.Schieflast.Value = Convert.ToDouble(num_Schieflast.Value);
            eingabe.NecTemperatures = check_NecTemperatures.Checked;
        }

        /// <summary>
        /// Redraws the four-value bar. Its scale runs from the absolute minimum's MinGui to the
        /// absolute maximum's MaxGui, and the bar can be edited only when the factor is entered by
        /// hand.
        /// </summary>
        private void DimFaktorDarstellung(VerschaltungsGrenzen verschaltungsGrenzen)
        {
            _balkenDimFaktor.From = verschaltungsGrenzen.AbsMinDimFaktor.MinGui;
            _balkenDimFaktor.To = verschaltungsGrenzen.AbsMaxDimFaktor.MaxGui;

            var absMin = verschaltungsGrenzen.AbsMinDimFaktor.ValueGui;
            var absMax = verschaltungsGrenzen.AbsMaxDimFaktor.ValueGui;
            // Only hand-entered values are pulled back into the scale. For example, with MinGui
            // 0.8 and a stored absolute minimum of 0.6, the bar shows 0.8. Computed values are
            // shown as they are.
            if (!check_DimFaktorBerechnen.Checked)
            {
                if (absMin < verschaltungsGrenzen.AbsMinDimFaktor.MinGui)
                {
                    // Clamping only changes the shown values; the container it was given stays
                    // as it is.
                    absMin = verschaltungsGrenzen.AbsMinDimFaktor.MinGui;
                }
                if (absMax > verschaltungsGrenzen.AbsMaxDimFaktor.MaxGui)
                {
                    absMax = verschaltungsGrenzen.AbsMaxDimFaktor.MaxGui;
                }
            }
            _balkenDimFaktor.AbsMin = absMin;
            _balkenDimFaktor.RelMin = verschaltungsGrenzen.RelMinDimFaktor.ValueGui;
            _balkenDimFaktor.RelMax = verschaltungsGrenzen.RelMaxDimFaktor.ValueGui;
            _balkenDimFaktor.AbsMax = absMax;
            // When the factor is computed, the bar is read-only, so the user cannot move values
            // that the next recompute would overwrite.
            _balkenDimFaktor.IsEnabled = !check_DimFaktorBerechnen.Checked;

            _balkenDimFaktor.PaintModulanzahl();
        }

        /// <summary>
        ///     Min - Max - Grenzen anzeigen
        /// </summary>
        /// <param name="verschaltungsGrenzen">zu zeigende Daten</param>
        private void Randbedingungen_Anzeigen(VerschaltungsGrenzen verschaltungsGrenzen)
        {
            // Setting Checked raises CheckedChanged only when the value changes. The next line
            // therefore sets the editor's enabled state explicitly for the unchanged case.
            check_Schieflast.Checked = verschaltungsGrenzen.IstSchieflast;
            num_Schieflast.Enabled = check_Schieflast.Checked;
            num_Schieflast.Value = verschaltungsGrenzen.Schieflast.Value;
            
            _gMinMppU.Value1 = verschaltungsGrenzen.GMinMppU.Value;
            _gMaxMppU.Value1 = verschaltungsGrenzen.GMaxMppU.Value;
            _gLeerU.Value1 = verschaltungsGrenzen.GLeerU.Value;
            _gMinMppU.Value2 = verschaltungsGrenzen.TminMppU.ValueGui;
            _gMaxMppU.Value2 = verschaltungsGrenzen.TmaxMppU.ValueGui;
            _gLeerU.Value2 = verschaltungsGrenzen.TleerU.ValueGui;
            // Set directly here because check_NecTemperaturesCheckedChanged returns early while
            // _isInitialsitionActive is true. Temperature fields are editable only when NEC
            // temperatures are off.
            _gMinMppU.SecondEditIsEnabled = !check_NecTemperatures.Checked;
            _gMaxMppU.SecondEditIsEnabled = !check_NecTemperatures.Checked;
            _gLeerU.SecondEditIsEnabled = !check_NecTemperatures.Checked;

        }

        private void check_MaxSystemSpannungCheckedChanged(object sender, EventArgs e)
        {
            // The system voltage editor follows its checkbox. Init sets the same state once at
            // startup, before any change event has fired.
            num_MaxSystemSpannung.Enabled = check_MaxSystemSpannung.Checked;
        }

        /// <summary>
        ///     Schieflast nur bei dreiphasigem Netz freigeben
        /// </summary>
        private void SchieflastFreigeben()
        {
            // Reads the phase setting from the shared model and is only called from Init, so the
            // enabled state reflects the network as it was when the dialog opened.
            pnl_Schieflast.Enabled = ModelClass.Instance.ACNetz.IsDreiPhasig;
            check_Schieflast.Enabled = ModelClass.Instance.ACNetz.IsDreiPhasig;
        }

        /// <summary>
        ///     Temperaturen nach NEC berechnen und anzeigen
        /// </summary>
        private void Berechnung_T_Absolut()
        {
            // Computes the NEC temperatures into a throwaway container from the module areas'
            // installation situations. Only the three temperature fields of the panels receive the
            // results.
            var temp = new VerschaltungsGrenzen();
            NECTemperaturesReader.CalculateNecTemperatures(temp, _moduleAreaList.Einbausituationen, true);
            try
            {
                _gMinMppU.Value2 = temp.TminMppU.ValueGui;
                _gMaxMppU.Value2 = temp.TmaxMppU.ValueGui;
                _gLeerU.Value2 = temp.TleerU.ValueGui;
            }
            catch (Exception)
            {
                // These are fixed fallback temperatures, converted into the user's temperature
                // unit. Clearing the NEC box below raises its CheckedChanged again, which
                // re-enables the temperature edits, and the outer handler then re-enables them
                // too.
                _gMinMppU.Value2 = 343.15.ToUserValue(Quantity.Temperatur);
                _gMaxMppU.Value2 = 288.15.ToUserValue(Quantity.Temperatur);
                _gLeerU.Value2 = 263.15.ToUserValue(Quantity.Temperatur);
                check_NecTemperatures.Checked = false;
            }
        }

        #endregion


        #region Konstruktor

        public FormRandbedingungen(ModuleAreaList areaList)
        {
            // InitializeComponent must run first, because every later step uses the designer
            // controls.
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            // The network header label takes the temperature header's font and colour, so both
            // section headers look the same.
            ulbl_Netz.Font = lbl_Temperaturen.Font;
            ulbl_Netz.ForeColor = lbl_Temperaturen.ForeColor;
            _moduleAreaList = areaList;
            // The curtailment label and panel appear only when the feature setting allows infeed
            // curtailment. They are hidden, not removed.
            var checkStatus = FeatureSettings.Inst.WithEinspeiseAbregelung;
            lbl_AbregelungText.Visible = checkStatus;
            pnl_Abregelung.Visible = checkStatus;
            // Init must come before Ergebnis_Ausgeben, because the bars and two-value panels it
            // creates are written there. Setting the dimensioning checkbox can also run the
            // recompute handler, which reads _balkenDimFaktor.
            Init();
            Ergebnis_Ausgeben(ModelClass.Instance.InverterData.Verschaltungsgrenzen, ModelClass.Instance.ACNetz);
        }

        /// <summary>
        /// Fills every control from a container and a network model. It is used at startup with the
        /// model's current limits and again after loading defaults.
        /// </summary>
        private void Ergebnis_Ausgeben(VerschaltungsGrenzen verschaltungsGrenzen, ACNetzModel aCNetz)
        {
            // While this is true, check_NecTemperaturesCheckedChanged ignores the checkbox change
            // below. This keeps the stored temperatures from being replaced by freshly computed
            // NEC values. It is reset at the end.
            _isInitialsitionActive = true;

            // Only _gMinMppU gets new captions and limits here. _gMaxMppU and _gLeerU keep the
            // setup they were copied with in Init.
            _gMinMppU.Text1 = verschaltungsGrenzen.GMinMppU.Caption;
            _gMinMppU.Min1 = verschaltungsGrenzen.GMinMppU.Min.RoundToDouble();
            _gMinMppU.Max1 = verschaltungsGrenzen.GMinMppU.Max.RoundToDouble();
            _gMinMppU.Unit1 = verschaltungsGrenzen.GMinMppU.UnitText;
            _gMinMppU.Text2 = verschaltungsGrenzen.TminMppU.Caption;
            _gMinMppU.Min2 = verschaltungsGrenzen.TminMppU.MinGui;
            _gMinMppU.Max2 = verschaltungsGrenzen.TminMppU.MaxGui;

            lbl_SchieflastEinheit.Text = verschaltungsGrenzen.Schieflast.UnitText;
            num_Schieflast.MinValue = verschaltungsGrenzen.Schieflast.Min.RoundToDouble();
            num_Schieflast.MaxValue = verschaltungsGrenzen.Schieflast.Max;
            num_MaxSystemSpannung.MinValue = verschaltungsGrenzen.MaxSystemSpannung.Min;
            num_MaxSystemSpannung.MaxValue = verschaltungsGrenzen.MaxSystemSpannung.Max;
            lbl_MaxSystemSpannungEinheit.Text = verschaltungsGrenzen.MaxSystemSpannung.UnitText;

            // If this changes the checkbox state, its CheckedChanged runs
            // DimensionierungsfaktorBerechnenbtnClick at once. That handler reads the bar's values
            // as they were before the redraw below.
            check_DimFaktorBerechnen.Checked = verschaltungsGrenzen.IstDimFaktorBerechnen;
            check_MaxSystemSpannung.Checked = verschaltungsGrenzen.IstMaxSystemSpannung;
            num_MaxSystemSpannung.Value = verschaltungsGrenzen.MaxSystemSpannung.Value;
            check_NecTemperatures.Checked = verschaltungsGrenzen.NecTemperatures;

            lbl_Verschiebefaktor.Text = aCNetz.Verschiebefaktor.ValueAndUnit;
            lbl_Abregelung.Text = aCNetz.TextAbregelung();

            // Redrawn from the given container, so the displayed bar matches the loaded values and
            // not a recompute result.
            DimFaktorDarstellung(verschaltungsGrenzen);

            // Each two-value bar gets its range from the relative value's MinGui to the absolute
            // value's MaxGui, then its two values, and is then redrawn.
            _balkenMaxMppU.From = verschaltungsGrenzen.RelMaxMppUFaktor.MinGui;
            _balkenMaxMppU.To = verschaltungsGrenzen.AbsMaxMppUFaktor.MaxGui;
            _balkenMaxMppU.RelVal = verschaltungsGrenzen.RelMaxMppUFaktor.ValueGui;
            _balkenMaxMppU.AbsVal = verschaltungsGrenzen.AbsMaxMppUFaktor.ValueGui;
            _balkenMaxMppU.PaintModulanzahl();
            _balkenMinMppU.From = verschaltungsGrenzen.RelMinMppUFaktor.MinGui;
            _balkenMinMppU.To = verschaltungsGrenzen.AbsMinMppUFaktor.MaxGui;
            _balkenMinMppU.RelVal = verschaltungsGrenzen.RelMinMppUFaktor.ValueGui;
            _balkenMinMppU.AbsVal = verschaltungsGrenzen.AbsMinMppUFaktor.ValueGui;
            _balkenMinMppU.PaintModulanzahl();
            _balkenMaxIwr.From = verschaltungsGrenzen.RelMaxIwr.MinGui;
            _balkenMaxIwr.To = verschaltungsGrenzen.AbsMaxIwr.MaxGui;
            _balkenMaxIwr.RelVal = verschaltungsGrenzen.RelMaxIwr.ValueGui;
            _balkenMaxIwr.AbsVal = verschaltungsGrenzen.AbsMaxIwr.ValueGui;
            _balkenMaxIwr.PaintModulanzahl();
            // Runs last, while the flag is still set, so the temperature fields show the stored
            // values and not NEC results.
            Randbedingungen_Anzeigen(verschaltungsGrenzen);
            _isInitialsitionActive = false;
        }

        private void Init()
        {
            // Matches the voltage editor's enabled state to its checkbox, which is still unchecked
            // at this point. Ergebnis_Ausgeben later sets the real state through the change event.
            num_MaxSystemSpannung.Enabled = check_MaxSystemSpannung.Checked;
            SchieflastFreigeben();

            // The bars sit in column 2 beside their labels in tableLayoutPanel_Grenzen: the
            // dimensioning factor in row 0, min MPP voltage in row 4, max MPP voltage in row 6 and
            // max inverter current in row 8.
            _balkenDimFaktor = new BalkenVierZahlen();
            tableLayoutPanel_Grenzen.Controls.Add(_balkenDimFaktor, 2, 0);
            _balkenMinMppU = new BalkenZweiZahlen();
            tableLayoutPanel_Grenzen.Controls.Add(_balkenMinMppU, 2, 4);
            _balkenMaxMppU = new BalkenZweiZahlen();
            tableLayoutPanel_Grenzen.Controls.Add(_balkenMaxMppU, 2, 6);
            _balkenMaxIwr = new BalkenZweiZahlen();
            tableLayoutPanel_Grenzen.Controls.Add(_balkenMaxIwr, 2, 8);
            var checkStatus = ModelClass.Instance.InverterData.Verschaltungsgrenzen;
            // The captions, limits and units come from the model's current limits, because the
            // panel needs them before any values are loaded.
            _gMinMppU = new PanelZweiWerte
                            {
                                Text1 = checkStatus.GMinMppU.Caption,
                                Min1 = checkStatus.GMinMppU.MinGui,
                                Max1 = checkStatus.GMinMppU.MaxGui,
                                Unit1 = checkStatus.GMinMppU.UnitText,
                                Text2 = checkStatus.TminMppU.Caption,
                                Unit2 = checkStatus.TminMppU.UnitText
                            };
            // Rows 5, 6 and 7 line up with lbl_TMinMppU, lbl_TMaxMppU and label12 in the second
            // grid.
            tableLayoutPanel_Grenzen2.Controls.Add(_gMinMppU, 2, 5);
            // Both copies are made from _gMinMppU after its setup is complete, so they must come
            // after its initializer.
            _gMaxMppU = _gMinMppU.Copy();
            tableLayoutPanel_Grenzen2.Controls.Add(_gMaxMppU, 2, 6);
            _gLeerU = _gMinMppU.Copy();
            tableLayoutPanel_Grenzen2.Controls.Add(_gLeerU, 2, 7);
            // The legend swatches use the shared colour set, so the legend matches the colours of
            // the bars.
            pnl_Gruen.BackColor = ColorsPV.Instance.GreenFillColor;
            pnl_Gelb.BackColor = ColorsPV.Instance.YellowFillColor;
            pnl_Rot.BackColor = ColorsPV.Instance.RedFillColor;
            pnl_Legende.BackColor = ColorsPV.Instance.StripedTableAndBackgroundStatusPanel;
        }
        #endregion

        #region Events

        private void btn_HilfeClick(object sender, EventArgs e)
        {
            // Brings the dialog to the front before help opens. The F1 path through
            // BtnHelpRequested shows the same help topic.
            BringToFront();
            var g = new ConfigController();
            g.ShowHelp(HelpIDs.Verschaltungsgrenzen);
        }

        private void BestätigenOkButtonClick(object sender, EventArgs e)
        {
            // Only OK writes to the shared model. btn_OK has DialogResult OK, so the dialog closes
            // after this runs. Cancel has no handler, so nothing is written.
            SpeicherSettings(ModelClass.Instance.InverterData.Verschaltungsgrenzen, ModelClass.Instance.ACNetz);
        }

        private void btn_AlsStandardSpeichernClick(object sender, EventArgs e)
        {
            // Fills a fresh container from the controls and passes it to the defaults writer, so
            // the project's model limits stay unchanged.
            var temp = new VerschaltungsGrenzen();
            var temp2 = new ACNetzModel();
            SpeicherSettings(temp, ModelClass.Instance.ACNetz);
            QuareTix.PV.Main.Serialization.DefaultValuesWriter.SaveInterconnectionLimitDefaults(temp, temp2);
        }

        private void BtnHelpRequested(object sender, HelpEventArgs hlpevent)
        {
            var g = new ConfigController();
            g.ShowHelp(HelpIDs.Verschaltungsgrenzen);
        }

        private void btn_StandardLadenClick(object sender, EventArgs e)
        {
            // The loaded defaults are only displayed, and become the model's values only when OK
            // is pressed. The network labels keep showing the current model network.
            var temp = new VerschaltungsGrenzen();
            var temp2 = new ACNetzModel();
            Serialization.Serializer.LoadVerschaltungsGrenzen(temp, temp2);
            Ergebnis_Ausgeben(temp, ModelClass.Instance.ACNetz);
        }

        private void check_NecTemperaturesCheckedChanged(object sender, EventArgs e)
        {
            // This guard skips the checkbox changes made while Ergebnis_Ausgeben loads values.
            if (_isInitialsitionActive)
            {
                return;
            }
            if (check_NecTemperatures.Checked)
            {
                // Berechnung_T_Absolut may clear this checkbox if it fails. The lines below then
                // read the cleared state and enable editing.
                Berechnung_T_Absolut();
            }
            _gMinMppU.SecondEditIsEnabled = !check_NecTemperatures.Checked;
            _gMaxMppU.SecondEditIsEnabled = !check_NecTemperatures.Checked;
            _gLeerU.SecondEditIsEnabled = !check_NecTemperatures.Checked;
        }

        private void localSchieflastEnabled_CheckedChanged(object sender, EventArgs e)
        {
            // The unbalanced-load editor follows its checkbox. Randbedingungen_Anzeigen repeats
            // this for loads that do not change the state.
            num_Schieflast.Enabled = check_Schieflast.Checked;
        }
        #endregion
        private void Form_Closed(object sender, FormClosedEventArgs e)
        {
            // These panels and bars were created in Init and are not part of the components
            // container, so they are disposed here when the form closes.
            _gMinMppU.Dispose();
            _gMaxMppU.Dispose();
            _balkenDimFaktor.Dispose();
            _balkenMaxMppU.Dispose();
            _balkenMaxIwr.Dispose();
            _balkenMinMppU.Dispose();
            _gLeerU.Dispose();
        }
        #region Bestehende Methoden
        /// <summary>
        /// Disposes the components container, which holds the tooltip. Controls added to the form
        /// are disposed through the base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the two tabs and their grids, the legend, the button row and the tooltip, applies
        /// localized resources, and wires the change, click, help and close handlers used above.
        /// The runtime bars and panels are added later by Init into the grid cells left free here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormRandbedingungen));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.Page_Temperatur = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutPanel_Grenzen = new System.Windows.Forms.TableLayoutPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.pictureBoxHilfe = new System.Windows.Forms.PictureBox();
            this.label5 = new System.Windows.Forms.Label();
            this.check_DimFaktorBerechnen = new System.Windows.Forms.CheckBox();
            this.lbl_MaxIwr = new System.Windows.Forms.Label();
            this.lbl_Ueberschrift = new System.Windows.Forms.Label();
            this.pnl_Legende = new System.Windows.Forms.Panel();
            this.pnl_Rot = new System.Windows.Forms.Panel();
            this.label15 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.pnl_Gelb = new System.Windows.Forms.Panel();
            this.label17 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.pnl_Gruen = new System.Windows.Forms.Panel();
            this.lbl_MaxMppU = new System.Windows.Forms.Label();
            this.lbl_MinMppU = new System.Windows.Forms.Label();
            this.Page_Parameter = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutPanel_Grenzen2 = new System.Windows.Forms.TableLayoutPanel();
            this.pnlEditTMaxMppU = new System.Windows.Forms.Panel();
            this.num_MaxSystemSpannung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lbl_MaxSystemSpannungEinheit = new System.Windows.Forms.Label();
            this.lbl_Temperaturen = new System.Windows.Forms.Label();
            this.lbl_TMinMppU = new System.Windows.Forms.Label();
            this.lbl_TMaxMppU = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.check_Schieflast = new System.Windows.Forms.CheckBox();
            this.pnl_Schieflast = new System.Windows.Forms.Panel();
            this.num_Schieflast = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lbl_SchieflastEinheit = new System.Windows.Forms.Label();
            this.check_NecTemperatures = new System.Windows.Forms.CheckBox();
            this.check_MaxSystemSpannung = new System.Windows.Forms.CheckBox();
            this.panel5 = new System.Windows.Forms.Panel();
            this.lblMomentaneAbsoluteTemperaturen = new System.Windows.Forms.Label();
            this.lbl_Verschiebefaktor = new System.Windows.Forms.Label();
            this.pnl_VerschiebefaktorText = new System.Windows.Forms.Panel();
            this.label11 = new System.Windows.Forms.Label();
            this.pnl_Abregelung = new System.Windows.Forms.Panel();
            this.lbl_Abregelung = new System.Windows.Forms.Label();
            this.ulbl_Netz = new Infragistics.Win.Misc.UltraLabel();
            this.lbl_AbregelungText = new System.Windows.Forms.Label();
            this.pnl_Buttons = new System.Windows.Forms.Panel();
            this.btn_Hilfe = new System.Windows.Forms.Button();
            this.btn_AlsStandardSpeichern = new System.Windows.Forms.Button();
            this.btn_StandardLaden = new System.Windows.Forms.Button();
            this.btn_Abbrechen = new System.Windows.Forms.Button();
            this.btn_OK = new System.Windows.Forms.Button();
            this.tableLayoutPanel_Main = new System.Windows.Forms.TableLayoutPanel();
            this.tabControl = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.Page_Temperatur.SuspendLayout();
            this.tableLayoutPanel_Grenzen.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxHilfe)).BeginInit();
            this.pnl_Legende.SuspendLayout();
            this.Page_Parameter.SuspendLayout();
            this.tableLayoutPanel_Grenzen2.SuspendLayout();
            this.pnlEditTMaxMppU.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.num_MaxSystemSpannung)).BeginInit();
            this.pnl_Schieflast.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.num_Schieflast)).BeginInit();
            this.panel5.SuspendLayout();
            this.pnl_VerschiebefaktorText.SuspendLayout();
            this.pnl_Abregelung.SuspendLayout();
            this.pnl_Buttons.SuspendLayout();
            this.tableLayoutPanel_Main.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // Page_Temperatur
            // 
            this.Page_Temperatur.Controls.Add(this.tableLayoutPanel_Grenzen);
            resources.ApplyResources(this.Page_Temperatur, "Page_Temperatur");
            this.Page_Temperatur.Name = "Page_Temperatur";
            // 
            // tableLayoutPanel_Grenzen
            // 
            resources.ApplyResources(this.tableLayoutPanel_Grenzen, "tableLayoutPanel_Grenzen");
            this.tableLayoutPanel_Grenzen.Controls.Add(this.panel2, 1, 0);
            this.tableLayoutPanel_Grenzen.Controls.Add(this.check_DimFaktorBerechnen, 2, 1);
            this.tableLayoutPanel_Grenzen.Controls.Add(this.lbl_MaxIwr, 1, 8);
            this.tableLayoutPanel_Grenzen.Controls.Add(this.lbl_Ueberschrift, 1, 3);
            this.tableLayoutPanel_Grenzen.Controls.Add(this.pnl_Legende, 2, 9);
            this.tableLayoutPanel_Grenzen.Controls.Add(this.lbl_MaxMppU, 1, 6);
            this.tableLayoutPanel_Grenzen.Controls.Add(this.lbl_MinMppU, 1, 4);
            this.tableLayoutPanel_Grenzen.Name = "tableLayoutPanel_Grenzen";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.pictureBoxHilfe);
            this.panel2.Controls.Add(this.label5);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // pictureBoxHilfe
            // 
            this.pictureBoxHilfe.Image = Images.meldungen_info;
            resources.ApplyResources(this.pictureBoxHilfe, "pictureBoxHilfe");
            this.pictureBoxHilfe.Name = "pictureBoxHilfe";
            this.pictureBoxHilfe.TabStop = false;
            this.toolTip.SetToolTip(this.pictureBoxHilfe, resources.GetString("pictureBoxHilfe.ToolTip"));
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // check_DimFaktorBerechnen
            // 
            resources.ApplyResources(this.check_DimFaktorBerechnen, "check_DimFaktorBerechnen");
            this.check_DimFaktorBerechnen.Name = "check_DimFaktorBerechnen";
            this.check_DimFaktorBerechnen.UseVisualStyleBackColor = true;
            this.check_DimFaktorBerechnen.CheckedChanged += new System.EventHandler(this.DimensionierungsfaktorBerechnenbtnClick);
            // 
            // lbl_MaxIwr
            // 
            resources.ApplyResources(this.lbl_MaxIwr, "lbl_MaxIwr");
            this.lbl_MaxIwr.Name = "lbl_MaxIwr";
            // 
            // lbl_Ueberschrift
            // 
            resources.ApplyResources(this.lbl_Ueberschrift, "lbl_Ueberschrift");
            this.tableLayoutPanel_Grenzen.SetColumnSpan(this.lbl_Ueberschrift, 2);
            this.lbl_Ueberschrift.Name = "lbl_Ueberschrift";
            // 
            // pnl_Legende
            // 
            resources.ApplyResources(this.pnl_Legende, "pnl_Legende");
            this.pnl_Legende.BackColor = System.Drawing.Color.Transparent;
            this.pnl_Legende.Controls.Add(this.pnl_Rot);
            this.pnl_Legende.Controls.Add(this.label15);
            this.pnl_Legende.Controls.Add(this.label16);
            this.pnl_Legende.Controls.Add(this.pnl_Gelb);
            this.pnl_Legende.Controls.Add(this.label17);
            this.pnl_Legende.Controls.Add(this.label18);
            this.pnl_Legende.Controls.Add(this.pnl_Gruen);
            this.pnl_Legende.Name = "pnl_Legende";
            // 
            // pnl_Rot
            // 
            resources.ApplyResources(this.pnl_Rot, "pnl_Rot");
            this.pnl_Rot.Name = "pnl_Rot";
            // 
            // label15
            // 
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // pnl_Gelb
            // 
            resources.ApplyResources(this.pnl_Gelb, "pnl_Gelb");
            this.pnl_Gelb.Name = "pnl_Gelb";
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.Name = "label17";
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.label18.Name = "label18";
            // 
            // pnl_Gruen
            // 
            resources.ApplyResources(this.pnl_Gruen, "pnl_Gruen");
            this.pnl_Gruen.Name = "pnl_Gruen";
            // 
            // lbl_MaxMppU
            // 
            resources.ApplyResources(this.lbl_MaxMppU, "lbl_MaxMppU");
            this.lbl_MaxMppU.Name = "lbl_MaxMppU";
            // 
            // lbl_MinMppU
            // 
            resources.ApplyResources(this.lbl_MinMppU, "lbl_MinMppU");
            this.lbl_MinMppU.Name = "lbl_MinMppU";
            // 
            // Page_Parameter
            // 
            this.Page_Parameter.Controls.Add(this.tableLayoutPanel_Grenzen2);
            resources.ApplyResources(this.Page_Parameter, "Page_Parameter");
            this.Page_Parameter.Name = "Page_Parameter";
            // 
            // tableLayoutPanel_Grenzen2
            // 
            resources.ApplyResources(this.tableLayoutPanel_Grenzen2, "tableLayoutPanel_Grenzen2");
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.pnlEditTMaxMppU, 2, 2);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.lbl_Temperaturen, 1, 4);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.lbl_TMinMppU, 1, 5);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.lbl_TMaxMppU, 1, 6);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.label12, 1, 7);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.check_Schieflast, 1, 1);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.pnl_Schieflast, 2, 1);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.check_NecTemperatures, 1, 8);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.check_MaxSystemSpannung, 1, 2);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.panel5, 2, 11);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.pnl_VerschiebefaktorText, 1, 11);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.pnl_Abregelung, 2, 12);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.ulbl_Netz, 1, 10);
            this.tableLayoutPanel_Grenzen2.Controls.Add(this.lbl_AbregelungText, 1, 12);
            this.tableLayoutPanel_Grenzen2.Name = "tableLayoutPanel_Grenzen2";
            // 
            // pnlEditTMaxMppU
            // 
            this.pnlEditTMaxMppU.Controls.Add(this.num_MaxSystemSpannung);
            this.pnlEditTMaxMppU.Controls.Add(this.lbl_MaxSystemSpannungEinheit);
            resources.ApplyResources(this.pnlEditTMaxMppU, "pnlEditTMaxMppU");
            this.pnlEditTMaxMppU.Name = "pnlEditTMaxMppU";
            // 
            // num_MaxSystemSpannung
            // 
            resources.ApplyResources(this.num_MaxSystemSpannung, "num_MaxSystemSpannung");
            this.num_MaxSystemSpannung.MaskInput = resources.GetString("num_MaxSystemSpannung.MaskInput");
            this.num_MaxSystemSpannung.Name = "num_MaxSystemSpannung";
            this.num_MaxSystemSpannung.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.num_MaxSystemSpannung.PromptChar = ' ';
            // 
            // lbl_MaxSystemSpannungEinheit
            // 
            resources.ApplyResources(this.lbl_MaxSystemSpannungEinheit, "lbl_MaxSystemSpannungEinheit");
            this.lbl_MaxSystemSpannungEinheit.Name = "lbl_MaxSystemSpannungEinheit";
            // 
            // lbl_Temperaturen
            // 
            resources.ApplyResources(this.lbl_Temperaturen, "lbl_Temperaturen");
            this.tableLayoutPanel_Grenzen2.SetColumnSpan(this.lbl_Temperaturen, 2);
            this.lbl_Temperaturen.Name = "lbl_Temperaturen";
            // 
            // lbl_TMinMppU
            // 
            resources.ApplyResources(this.lbl_TMinMppU, "lbl_TMinMppU");
            this.lbl_TMinMppU.Name = "lbl_TMinMppU";
            // 
            // lbl_TMaxMppU
            // 
            resources.ApplyResources(this.lbl_TMaxMppU, "lbl_TMaxMppU");
            this.lbl_TMaxMppU.Name = "lbl_TMaxMppU";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // check_Schieflast
            // 
            resources.ApplyResources(this.check_Schieflast, "check_Schieflast");
            this.check_Schieflast.Name = "check_Schieflast";
            this.check_Schieflast.UseVisualStyleBackColor = true;
            this.check_Schieflast.CheckedChanged += new System.EventHandler(this.localSchieflastEnabled_CheckedChanged);
            // 
            // pnl_Schieflast
            // 
            this.pnl_Schieflast.Controls.Add(this.num_Schieflast);
            this.pnl_Schieflast.Controls.Add(this.lbl_SchieflastEinheit);
            resources.ApplyResources(this.pnl_Schieflast, "pnl_Schieflast");
            this.pnl_Schieflast.Name = "pnl_Schieflast";
            // 
            // num_Schieflast
            // 
            resources.ApplyResources(this.num_Schieflast, "num_Schieflast");
            this.num_Schieflast.Name = "num_Schieflast";
            this.num_Schieflast.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.num_Schieflast.PromptChar = ' ';
            // 
            // lbl_SchieflastEinheit
            // 
            resources.ApplyResources(this.lbl_SchieflastEinheit, "lbl_SchieflastEinheit");
            this.lbl_SchieflastEinheit.Name = "lbl_SchieflastEinheit";
            // 
            // check_NecTemperatures
            // 
            resources.ApplyResources(this.check_NecTemperatures, "check_NecTemperatures");
            this.tableLayoutPanel_Grenzen2.SetColumnSpan(this.check_NecTemperatures, 2);
            this.check_NecTemperatures.Name = "check_NecTemperatures";
            this.check_NecTemperatures.UseVisualStyleBackColor = true;
            this.check_NecTemperatures.CheckedChanged += new System.EventHandler(this.check_NecTemperaturesCheckedChanged);
            // 
            // check_MaxSystemSpannung
            // 
            resources.ApplyResources(this.check_MaxSystemSpannung, "check_MaxSystemSpannung");
            this.check_MaxSystemSpannung.Name = "check_MaxSystemSpannung";
            this.check_MaxSystemSpannung.UseCompatibleTextRendering = true;
            this.check_MaxSystemSpannung.UseVisualStyleBackColor = true;
            this.check_MaxSystemSpannung.CheckedChanged += new System.EventHandler(this.check_MaxSystemSpannungCheckedChanged);
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.lblMomentaneAbsoluteTemperaturen);
            this.panel5.Controls.Add(this.lbl_Verschiebefaktor);
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // lblMomentaneAbsoluteTemperaturen
            // 
            resources.ApplyResources(this.lblMomentaneAbsoluteTemperaturen, "lblMomentaneAbsoluteTemperaturen");
            this.lblMomentaneAbsoluteTemperaturen.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMomentaneAbsoluteTemperaturen.Name = "lblMomentaneAbsoluteTemperaturen";
            // 
            // lbl_Verschiebefaktor
            // 
            resources.ApplyResources(this.lbl_Verschiebefaktor, "lbl_Verschiebefaktor");
            this.lbl_Verschiebefaktor.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lbl_Verschiebefaktor.Name = "lbl_Verschiebefaktor";
            // 
            // pnl_VerschiebefaktorText
            // 
            this.pnl_VerschiebefaktorText.Controls.Add(this.label11);
            resources.ApplyResources(this.pnl_VerschiebefaktorText, "pnl_VerschiebefaktorText");
            this.pnl_VerschiebefaktorText.Name = "pnl_VerschiebefaktorText";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // pnl_Abregelung
            // 
            this.pnl_Abregelung.Controls.Add(this.lbl_Abregelung);
            resources.ApplyResources(this.pnl_Abregelung, "pnl_Abregelung");
            this.pnl_Abregelung.Name = "pnl_Abregelung";
            // 
            // lbl_Abregelung
            // 
            resources.ApplyResources(this.lbl_Abregelung, "lbl_Abregelung");
            this.lbl_Abregelung.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lbl_Abregelung.Name = "lbl_Abregelung";
            // 
            // ulbl_Netz
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            ((Infragistics.Shared.SubObjectBase)(appearance1)).ForceApplyResources = resources.GetString("appearance1.ForceApplyResources");
            this.ulbl_Netz.Appearance = appearance1;
            resources.ApplyResources(this.ulbl_Netz, "ulbl_Netz");
            this.ulbl_Netz.Name = "ulbl_Netz";
            // 
            // lbl_AbregelungText
            // 
            resources.ApplyResources(this.lbl_AbregelungText, "lbl_AbregelungText");
            this.lbl_AbregelungText.Name = "lbl_AbregelungText";
            // 
            // pnl_Buttons
            // 
            this.pnl_Buttons.Controls.Add(this.btn_Hilfe);
            this.pnl_Buttons.Controls.Add(this.btn_AlsStandardSpeichern);
            this.pnl_Buttons.Controls.Add(this.btn_StandardLaden);
            this.pnl_Buttons.Controls.Add(this.btn_Abbrechen);
            this.pnl_Buttons.Controls.Add(this.btn_OK);
            resources.ApplyResources(this.pnl_Buttons, "pnl_Buttons");
            this.pnl_Buttons.Name = "pnl_Buttons";
            // 
            // btn_Hilfe
            // 
            resources.ApplyResources(this.btn_Hilfe, "btn_Hilfe");
            this.btn_Hilfe.Image = Images.help;
            this.btn_Hilfe.Name = "btn_Hilfe";
            this.btn_Hilfe.UseVisualStyleBackColor = true;
            this.btn_Hilfe.Click += new System.EventHandler(this.btn_HilfeClick);
            this.btn_Hilfe.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.BtnHelpRequested);
            // 
            // btn_AlsStandardSpeichern
            // 
            resources.ApplyResources(this.btn_AlsStandardSpeichern, "btn_AlsStandardSpeichern");
            this.btn_AlsStandardSpeichern.Name = "btn_AlsStandardSpeichern";
            this.btn_AlsStandardSpeichern.UseVisualStyleBackColor = true;
            this.btn_AlsStandardSpeichern.Click += new System.EventHandler(this.btn_AlsStandardSpeichernClick);
            // 
            // btn_StandardLaden
            // 
            resources.ApplyResources(this.btn_StandardLaden, "btn_StandardLaden");
            this.btn_StandardLaden.Name = "btn_StandardLaden";
            this.btn_StandardLaden.UseVisualStyleBackColor = true;
            this.btn_StandardLaden.Click += new System.EventHandler(this.btn_StandardLadenClick);
            // 
            // btn_Abbrechen
            // 
            resources.ApplyResources(this.btn_Abbrechen, "btn_Abbrechen");
            this.btn_Abbrechen.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btn_Abbrechen.Name = "btn_Abbrechen";
            this.btn_Abbrechen.UseVisualStyleBackColor = true;
            // 
            // btn_OK
            // 
            resources.ApplyResources(this.btn_OK, "btn_OK");
            this.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btn_OK.Name = "btn_OK";
            this.btn_OK.UseVisualStyleBackColor = true;
            this.btn_OK.Click += new System.EventHandler(this.BestätigenOkButtonClick);
            // 
            // tableLayoutPanel_Main
            // 
            this.tableLayoutPanel_Main.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanel_Main, "tableLayoutPanel_Main");
            this.tableLayoutPanel_Main.Controls.Add(this.tabControl, 0, 0);
            this.tableLayoutPanel_Main.Controls.Add(this.pnl_Buttons, 0, 1);
            this.tableLayoutPanel_Main.Name = "tableLayoutPanel_Main";
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.ultraTabSharedControlsPage1);
            this.tabControl.Controls.Add(this.Page_Parameter);
            this.tabControl.Controls.Add(this.Page_Temperatur);
            resources.ApplyResources(this.tabControl, "tabControl");
            this.tabControl.Name = "tabControl";
            this.tabControl.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.tabControl.TabButtonStyle = (Infragistics.Win.UIElementButtonStyle)20;
            ultraTab1.TabPage = this.Page_Temperatur;
            resources.ApplyResources(ultraTab1, "ultraTabPageControl1");
            ((Infragistics.Shared.SubObjectBase)(ultraTab1)).ForceApplyResources = "";
            ultraTab2.TabPage = this.Page_Parameter;
            resources.ApplyResources(ultraTab2, "ultraTab_Parameter");
            ((Infragistics.Shared.SubObjectBase)(ultraTab2)).ForceApplyResources = "";
            this.tabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
            this.tabControl.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007;
            // 
            // ultraTabSharedControlsPage1
            // 
            resources.ApplyResources(this.ultraTabSharedControlsPage1, "ultraTabSharedControlsPage1");
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            // 
            // toolTip
            // 
            this.toolTip.AutomaticDelay = 300;
            this.toolTip.AutoPopDelay = 20000;
            this.toolTip.InitialDelay = 300;
            this.toolTip.ReshowDelay = 0;
            this.toolTip.ToolTipTitle = global::QuareTix.PV.Main.Properties.Resources.RS_Dimensionierungsfaktor;
            // 
            // FormRandbedingungen
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel_Main);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormRandbedingungen";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.Form_Closed);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.BtnHelpRequested);
            this.Page_Temperatur.ResumeLayout(false);
            this.tableLayoutPanel_Grenzen.ResumeLayout(false);
            this.tableLayoutPanel_Grenzen.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxHilfe)).EndInit();
            this.pnl_Legende.ResumeLayout(false);
            this.pnl_Legende.PerformLayout();
            this.Page_Parameter.ResumeLayout(false);
            this.tableLayoutPanel_Grenzen2.ResumeLayout(false);
            this.tableLayoutPanel_Grenzen2.PerformLayout();
            this.pnlEditTMaxMppU.ResumeLayout(false);
            this.pnlEditTMaxMppU.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.num_MaxSystemSpannung)).EndInit();
            this.pnl_Schieflast.ResumeLayout(false);
            this.pnl_Schieflast.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.num_Schieflast)).EndInit();
            this.panel5.ResumeLayout(false);
            this.panel5.PerformLayout();
            this.pnl_VerschiebefaktorText.ResumeLayout(false);
            this.pnl_VerschiebefaktorText.PerformLayout();
            this.pnl_Abregelung.ResumeLayout(false);
            this.pnl_Abregelung.PerformLayout();
            this.pnl_Buttons.ResumeLayout(false);
            this.tableLayoutPanel_Main.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        #region Inhaltsverzeichnis

        /// <summary>
        /// Owns the tooltip created with it, and is disposed in Dispose.
        /// </summary>
        private IContainer components = null;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl Page_Temperatur;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl Page_Parameter;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel_Grenzen;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel_Grenzen2;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.PictureBox pictureBoxHilfe;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.CheckBox check_DimFaktorBerechnen;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label lbl_Ueberschrift;
        private System.Windows.Forms.Label lbl_MaxIwr;
        private System.Windows.Forms.Label lbl_MaxMppU;
        private System.Windows.Forms.Label lbl_MinMppU;
        private System.Windows.Forms.Panel pnl_Legende;
        private System.Windows.Forms.Panel pnl_Rot;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Panel pnl_Gelb;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Panel pnl_Gruen;
        private System.Windows.Forms.Label lbl_Temperaturen;
        private System.Windows.Forms.Label lbl_TMinMppU;
        private System.Windows.Forms.Label lbl_TMaxMppU;
        private Infragistics.Win.Misc.UltraLabel ulbl_Netz;
        private System.Windows.Forms.CheckBox check_Schieflast;
        private System.Windows.Forms.Panel pnl_Buttons;
        private System.Windows.Forms.Panel pnl_VerschiebefaktorText;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Panel pnl_Abregelung;
        private System.Windows.Forms.Label lbl_Abregelung;
        private System.Windows.Forms.Label lbl_AbregelungText;
        private System.Windows.Forms.CheckBox check_NecTemperatures;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Label lblMomentaneAbsoluteTemperaturen;
        private System.Windows.Forms.Label lbl_Verschiebefaktor;
        private System.Windows.Forms.Panel pnl_Schieflast;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor num_Schieflast;
        private System.Windows.Forms.Label lbl_SchieflastEinheit;
        private System.Windows.Forms.Button btn_Abbrechen;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor num_MaxSystemSpannung;
        private System.Windows.Forms.CheckBox check_MaxSystemSpannung;
        private System.Windows.Forms.Label lbl_MaxSystemSpannungEinheit;
        private System.Windows.Forms.Panel pnlEditTMaxMppU;
        private System.Windows.Forms.Button btn_Hilfe;
        private System.Windows.Forms.Button btn_AlsStandardSpeichern;
        private System.Windows.Forms.Button btn_StandardLaden;
        private System.Windows.Forms.Button btn_OK;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel_Main;
        private Infragistics.Win.UltraWinTabControl.UltraTabControl tabControl;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private System.Windows.Forms.ToolTip toolTip;

        #endregion
    }
}
