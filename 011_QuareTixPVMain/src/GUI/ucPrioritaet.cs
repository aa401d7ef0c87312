/*
 * A WinForms user control that edits one priority profile held in a Prio object: a time window
 * whose start and end each carry a lower and an upper SOC value, plus start and stop thresholds
 * shown only when the load panel is requested. The SOC and threshold editors are data-bound to the
 * Prio members. The two time editors are mirrored in startMinutes and endMinutes (minutes since
 * midnight) and written back to Prio by UpdateTimes. Leave, ValueChanged and Validating handlers
 * snap times to 15-minute steps, keep a 5-point gap between paired SOC values and keep the stop
 * threshold below the start threshold, then rebuild the ucChart preview in pnlChart.
 * IsInitializing suppresses this chain until the constructor has finished.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Properties;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinMaskedEdit;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    ///     Elemente für die Prioritätsnutzung (mit oder ohne Ladestation)
    /// </summary>
    public class ucPrioritaet : UserControl
    {
		#region Constants

		/// <summary>
		/// Kleinste Schrittweite
		/// </summary>
		private const double MinStep = 0.1;

		/// <summary>
		/// Mindestabstand zwischen 2 SOC Prozentwerten
		/// </summary>
		private const int MinSocDistance = 5;

		/// <summary>
		/// Zeitraster der Eingabe in Minuten
		/// </summary>
		private const int TimeStepMinutes = 15;

		#endregion

		#region Fields

		/// <summary>
		/// Speicher sämtliche SOC Werte
		/// </summary>
		private readonly Prio prio;

		/// <summary>
		/// Beginn des Zeitfensters in Minuten seit Mitternacht
		/// </summary>
		private int startMinutes;

		/// <summary>
		/// Ende des Zeitfensters in Minuten seit Mitternacht
		/// </summary>
		private int endMinutes;

		/// <summary>
		/// Set for the whole constructor so the ValueChanged events raised by designer defaults and
		/// by InitEditors return early, before startMinutes and endMinutes hold the data's times.
		/// </summary>
		private bool isInitializing;

		private IContainer components;
		/// <summary>
		/// Holds at most one ucChart, which UpdateChart disposes and recreates on every successful
		/// redraw.
		/// </summary>
		private Panel pnlChart;
		private TableLayoutPanel tlpMain;
		/// <summary>
		/// editSOC2/editSOC1 are the lower/upper pair for the window start and editSOC4/editSOC3
		/// the pair for the window end, as UpdateChart reads them.
		/// </summary>
		private UltraNumericEditor editSOC2;
		private UltraNumericEditor editSOC4;
		private UltraNumericEditor editSOC1;
		private UltraNumericEditor editSOC3;
		private Label lblSOC2;
		private Label lblSOC4;
		private Label lblSOC1;
		private Label lblSOC3;
		private UltraMaskedEdit editZeit1;
		private UltraMaskedEdit editZeit2;
		private Label editZeit3Label;
		private Label editZeit2Label;
		private Label editZeit1Label;
		private UltraCheckEditor ckbLastSt;
		private Label lblStoppschwelleUnit;
		private Label lblStartschwelleUnit;
		private UltraNumericEditor editStoppschwelle;
		private UltraNumericEditor editStartschwelle;
		private Label lblStoppschwelle;
		private Label lblStartschwelle;
		private Label lblSOC3Unit;
		private Label lblSOC4Unit;
		private Label lblSOC1Unit;
		private Label lblSOC2Unit;
		private UltraGroupBox grpZeit2;
		private UltraGroupBox grpZeit1;
		private Label lblZeit2;
		private Label lblZeit1;
		private UltraGroupBox grboxCharge;
		private TableLayoutPanel tlpZeit1;
		private TableLayoutPanel tlpLast;
		private TableLayoutPanel tlpZeit2;
		private TableLayoutPanel tlpPrio;
		private UltraGroupBox grpPrio;

		#endregion

		#region Konstruktoren

		/// <summary>Initializes a new instance of the ucPrioritaet class.</summary>
		/// <param name="Data">The data.</param>
		/// <param name="titel">The titel.</param>
		/// <param name="showLoadPanel">if set to <c>true</c> show load panel.</param>
		public ucPrioritaet(Prio Data, string titel, bool showLoadPanel)
        {
            components = null;
            // Must be set before InitializeComponent, because the designer's Value assignments
            // already fire the SOC ValueChanged handlers.
            IsInitializing = true;
            InitializeComponent();

			GuiConfig.Instance.ConfigureControls(this);

			grpPrio.Text = titel;

            prio = Data;

			// The three time labels share one resource prefix and differ only by the appended
			// table string.
			editZeit1Label.Text = string.Concat(Resources.RS_Zeit, HiddenStrings.HiddenStringTable.Get(297168));
			editZeit2Label.Text = string.Concat(Resources.RS_Zeit, HiddenStrings.HiddenStringTable.Get(297178));
			editZeit3Label.Text = string.Concat(Resources.RS_Zeit, HiddenStrings.HiddenStringTable.Get(297188));
			InitEditors();

            // Minutes since midnight, e.g. 06:30 gives 6 * 60 + 30 = 390; this seeds the fallback
            // that ParseTimes uses for an empty editor.
            DateTime zeit1 = Convert.ToDateTime(Data.Time1.Value);
            DateTime zeit2 = Convert.ToDateTime(Data.Time2.Value);
            startMinutes = zeit1.Hour * 60 + zeit1.Minute;
            endMinutes = zeit2.Hour * 60 + zeit2.Minute;

            ckbLastSt.Checked = Data.LastStart.Value;
            // Called directly so the threshold editors' enabled state and prio.LastStart match the
            // data even if setting Checked raised no change event.
            SetLastStart(ckbLastSt.Checked);

            // Without the load panel its controls are hidden and disabled, LastStart is forced off
            // in the data, and grpPrio grows from the designer's three columns to five to cover
            // the hidden group at column 4.
            if (!showLoadPanel)
            {
                foreach (Control c in grboxCharge.Controls)
                {
                    c.Enabled = false;
                    c.Visible = false;
                }

                grboxCharge.Visible = false;
                Data.LastStart.Value = false;

                tlpMain.SetColumnSpan(grpPrio, 5);
			}

            // From here on edits run the full adjust-and-redraw chain; the first chart is drawn by
            // the Load event.
            IsInitializing = false;
        }


        #endregion

        /// <summary>Gets or sets a value indicating whether the control is being initialized.</summary>
        private bool IsInitializing
	    {
	        get { return isInitializing; }
	        set { isInitializing = value; }
	    }

        #region Methoden

		/// <summary>
		/// LastStart aktivieren/deaktivieren
		/// </summary>
		private void SetLastStart(bool a)
        {
            // Writes the flag into the data as well as enabling or disabling the threshold editors
            // and their labels.
            prio.LastStart.Value = a;
            editStartschwelle.Enabled = a;
            editStoppschwelle.Enabled = a;
            lblStartschwelleUnit.Enabled = a;
            lblStoppschwelleUnit.Enabled = a;
            lblStartschwelle.Enabled = a;
            lblStoppschwelle.Enabled = a;
        }

		/// <summary>
		/// Eingabe wurde falsch getätigt
		/// </summary>
		private void OnMaskValidationError(object a, MaskValidationErrorEventArgs b)
		{
			// Revert makes the masked time editor drop input that fails the mask instead of
			// keeping it.
			b.Revert = true;
		}

		/// <summary>
		/// Initialisiert die SOC Eingabefelder
		/// </summary>
		private void InitEditors()
        {
            // The time editors are not bound; their values reach prio only through UpdateTimes.
            editZeit1.Value = prio.Time1.Value;
            editZeit2.Value = prio.Time2.Value;

            editSOC1.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297198), prio.SOC1, HiddenStrings.HiddenStringTable.Get(297212)));
			editSOC2.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297226), prio.SOC2, HiddenStrings.HiddenStringTable.Get(297240)));
			editSOC3.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297254), prio.SOC3, HiddenStrings.HiddenStringTable.Get(297268)));
			editSOC4.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297282), prio.SOC4, HiddenStrings.HiddenStringTable.Get(297296)));
			// Further bindings on the same SOC objects, two per editor, in addition to the one
			// added above.
			editSOC1.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297310), prio.SOC1, HiddenStrings.HiddenStringTable.Get(297330));
			editSOC1.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297340), prio.SOC1, HiddenStrings.HiddenStringTable.Get(297360));
			editSOC2.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297370), prio.SOC2, HiddenStrings.HiddenStringTable.Get(297390));
			editSOC2.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297400), prio.SOC2, HiddenStrings.HiddenStringTable.Get(297420));
			editSOC3.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297430), prio.SOC3, HiddenStrings.HiddenStringTable.Get(297450));
			editSOC3.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297460), prio.SOC3, HiddenStrings.HiddenStringTable.Get(297480));
			editSOC4.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297490), prio.SOC4, HiddenStrings.HiddenStringTable.Get(297510));
			editSOC4.DataBindings.Add(HiddenStrings.HiddenStringTable.Get(297520), prio.SOC4, HiddenStrings.HiddenStringTable.Get(297540));

            // This binding is added first, so it is DataBindings[0], the one the Validated
            // handlers push with WriteValue after clamping.
            editStartschwelle.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297550), prio.StartLastschwelle, HiddenStrings.HiddenStringTable.Get(297564)));
            editStoppschwelle.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297578), prio.StoppLastschwelle, HiddenStrings.HiddenStringTable.Get(297592)));

            ckbLastSt.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297606), prio.LastStart, HiddenStrings.HiddenStringTable.Get(297624)));

            editStartschwelle.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297638), prio.StartLastschwelle, HiddenStrings.HiddenStringTable.Get(297658)));
            editStoppschwelle.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297668), prio.StoppLastschwelle, HiddenStrings.HiddenStringTable.Get(297688)));

            editStartschwelle.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297698), prio.StartLastschwelle, HiddenStrings.HiddenStringTable.Get(297718)));
            editStoppschwelle.DataBindings.Add(new Binding(HiddenStrings.HiddenStringTable.Get(297728), prio.StoppLastschwelle, HiddenStrings.HiddenStringTable.Get(297748)));
        }

		/// <summary>
		/// Startschwelle ändert sich
		/// </summary>
		private void OnStartschwelleValidated(object a, EventArgs b)
        {
            // The stop threshold must stay strictly below the start threshold; with stop 5.0 and
            // start 4.0 the start becomes 5.1.
            if ((double)editStoppschwelle.Value >= (double)editStartschwelle.Value)
            {
                editStartschwelle.Value = (double)editStoppschwelle.Value + MinStep;

                // The sender is the edited editor; WriteValue pushes the corrected value into its
                // first binding's data object right away.
                UltraNumericEditor ctr = a as UltraNumericEditor;

                if (ctr.DataBindings.Count > 0)
                {
                    ctr.DataBindings[0].WriteValue();
                }
            }
        }

		/// <summary>
		/// Stoppschwelle ändert sich
		/// </summary>
		private void OnStoppschwelleValidated(object a, EventArgs b)
        {
            // Mirror of the start rule: with start 4.0 and stop 4.0 the stop becomes 3.9.
            if ((double)editStoppschwelle.Value >= (double)editStartschwelle.Value)
            {
                editStoppschwelle.Value = (double)editStartschwelle.Value - MinStep;

                UltraNumericEditor ctr = a as UltraNumericEditor;

                if (ctr.DataBindings.Count > 0)
                {
                    ctr.DataBindings[0].WriteValue();
                }
            }
        }

		/// <summary>
		/// Zeitwerte aktualisieren
		/// </summary>
		private void UpdateTimes()
        {
            // Only UpdateChart calls this, after a redraw, so prio gets new times only when the
            // window and both SOC pairs passed its checks.
            prio.Time1.Value = editZeit1.Value.ToInvariantTime();
            prio.Time2.Value = editZeit2.Value.ToInvariantTime();
        }

        /// <summary>
        /// Re-reads both time editors before drawing; used by Load, panel resize and every SOC
        /// adjustment.
        /// </summary>
        private void UpdateView()
        {
            ParseTimes();
            UpdateChart();
        }

        /// <summary>
        /// Eingabewerte angleichen
        /// </summary>
        private void UpdateChart()
        {
            // Lower values come from editSOC2 and editSOC4, upper values from editSOC1 and
            // editSOC3.
            int socMin1 = Convert.ToInt32(editSOC2.Value);
            int socMin2 = Convert.ToInt32(editSOC4.Value);
            int socMax1 = Convert.ToInt32(editSOC1.Value);
            int socMax2 = Convert.ToInt32(editSOC3.Value);

            // Any inconsistent pair or an empty or reversed window leaves the previous chart in
            // place and skips UpdateTimes.
            if (socMin1 > socMax1)
            {
                return;
            }

            if (socMin2 > socMax2)
            {
                return;
            }

            if (this.endMinutes <= this.startMinutes)
            {
                return;
            }
            // The old controls are copied to an array first, so they can be disposed after Clear
            // without walking the live collection.
            Control[] oldCharts = new Control[pnlChart.Controls.Count];
            pnlChart.Controls.CopyTo(oldCharts, 0);
            pnlChart.Controls.Clear();
            foreach (Control oldChart in oldCharts)
            {
                oldChart.Dispose();
            }

            // The chart gets the panel's current size, which is why the panel's Resize handler
            // rebuilds it.
            ucChart chart = new ucChart(this.startMinutes, this.endMinutes, socMin1, socMin2, socMax1, socMax2, pnlChart.Width, pnlChart.Height)
            {
                Dock = DockStyle.Fill
            };

			pnlChart.Controls.Add(chart);

			UpdateTimes();
        }

        private void OnLastStartCheckedChanged(object a, EventArgs b)
        {
            SetLastStart(ckbLastSt.Checked);
        }

		/// <summary>
		/// Zeit1 verlassen (neu setzen)
		/// </summary>
		private void OnZeit1Leave(object a, EventArgs b)
        {
            // Skipped while the constructor assigns values, since the minute fields are not yet
            // valid.
            if (this.IsInitializing)
            {
                return;
            }

            ParseTimes();

            bool isNotValid = false;

            // Rounds the start up to the next quarter hour, e.g. 07:07 (427) becomes 435 (07:15).
            while ((this.startMinutes % TimeStepMinutes) != 0)
            {
                this.startMinutes++;
                isNotValid = true;
            }

            // The window must be at least 15 minutes; with the end at 480 (08:00) and the start
            // rounded to 480, the start is moved back to 465 (07:45).
            if (endMinutes < startMinutes + TimeStepMinutes)
            {
                this.startMinutes = endMinutes - TimeStepMinutes;
                isNotValid = true;
            }

            if (isNotValid)
            {
                // A corrected start is written back as hours and minutes joined by the table
                // string.
                int hours = this.startMinutes / 60;
                int mins = this.startMinutes % 60;
                editZeit1.Value = hours + HiddenStrings.HiddenStringTable.Get(297758) + mins;
            }

            UpdateChart();
        }

		/// <summary>
		/// Zeit2 verlassen (neu setzen)
		/// </summary>
		private void OnZeit2Leave(object a, EventArgs b)
        {
            if (this.IsInitializing)
            {
                return;
            }

            ParseTimes();

            bool isNotValid = false;

            // 1425 is 23:45, the last quarter hour of the day; later ends are not rounded, because
            // the next multiple would be 1440.
            if (endMinutes <= 1425)
            {
                while ((endMinutes % TimeStepMinutes) != 0)
                {
                    endMinutes++;
                    isNotValid = true;
                }
            }

            // A too-early end is pushed to the start plus 15, e.g. start 600 (10:00) gives end 615
            // (10:15).
            if (endMinutes < startMinutes + TimeStepMinutes)
            {
                endMinutes = startMinutes + TimeStepMinutes;
                isNotValid = true;
            }

            if (isNotValid)
            {
                int hours = endMinutes / 60;
                int mins = endMinutes % 60;
                editZeit2.Value = hours + HiddenStrings.HiddenStringTable.Get(297764) + mins;
            }

            UpdateChart();
        }

        /// <summary>
        /// Zeitwerte aus den Eingabefeldern lesen
        /// </summary>
        private void ParseTimes()
        {
            // An emptied editor is refilled from the last parsed minutes, e.g. 450 gives hours 7
            // and minutes 30.
            if (editZeit1.Value == System.DBNull.Value)
            {
                int hours = startMinutes / 60;
                int mins = startMinutes % 60;
                editZeit1.Value = hours + HiddenStrings.HiddenStringTable.Get(297770) + mins;
            }

            if (editZeit2.Value == System.DBNull.Value)
            {
                int hours = endMinutes / 60;
                int mins = endMinutes % 60;
                editZeit2.Value = hours + HiddenStrings.HiddenStringTable.Get(297776) + mins;
            }

            // Both fields are refreshed from the editors, overwriting values set by earlier
            // corrections.
            DateTime zeit1 = Convert.ToDateTime(editZeit1.Value);
            DateTime zeit2 = Convert.ToDateTime(editZeit2.Value);

            startMinutes = zeit1.Hour * 60 + zeit1.Minute;
            endMinutes = zeit2.Hour * 60 + zeit2.Minute;
        }

        private void OnControlLoad(object a, EventArgs b)
		{
			UpdateView();
		}

		/// <summary>
		/// Rebuilding on resize keeps the chart's size in step with the panel.
		/// </summary>
		private void OnChartPanelResize(object a, EventArgs b)
		{
			UpdateView();
		}

		/// <summary>
		/// Value changes, including 15-minute spin steps, get the same snapping as leaving the
		/// field.
		/// </summary>
		private void OnZeit2ValueChanged(object a, EventArgs b)
		{
			OnZeit2Leave(a, b);
		}

		private void OnZeit1ValueChanged(object a, EventArgs b)
		{
			OnZeit1Leave(a, b);
		}

        /// <summary>
        /// a is the lower SOC editor, b the upper one, and c tells which was edited: false moves
        /// the lower value, true moves the upper one.
        /// </summary>
        private void AdjustSocRange(UltraNumericEditor a, UltraNumericEditor b, bool c)
        {
            if (this.IsInitializing)
            {
                return;
            }

            int Value = Convert.ToInt32(a.Value);   //Min-SOC
            int Value2 = Convert.ToInt32(b.Value);  //Max-SOC

            // Keeps at least 5 points between the pair: with an upper value of 50 and a lower
            // value of 48 typed in, the lower value becomes 45; with a lower value of 45 and an
            // upper value of 47 typed in, the upper value becomes 50.
            if (Value > Value2 - MinSocDistance)
            {
                if (!c)
                {
                    a.Value = b.Value.ToInt() - MinSocDistance;
                }
                else
                {
                    b.Value = a.Value.ToInt() + MinSocDistance;
                }
            }

            // Redraws after each adjustment, whether or not a value was moved.
            UpdateView();
        }

		/// <summary>
		/// Validating and ValueChanged of each SOC editor run the same adjustment, so a gap too
		/// small is corrected while typing and again on leaving.
		/// </summary>
		private void OnSOC2Validating(object a, CancelEventArgs b)
		{
			this.AdjustSocRange(editSOC2, editSOC1, false);
		}

		private void OnSOC1Validating(object a, CancelEventArgs b)
		{
			this.AdjustSocRange(editSOC2, editSOC1, true);
		}

		private void OnSOC4Validating(object a, CancelEventArgs b)
		{
			this.AdjustSocRange(editSOC4, editSOC3, false);
		}

		private void OnSOC3Validating(object a, CancelEventArgs b)
		{
			this.AdjustSocRange(editSOC4, editSOC3, true);
		}

		private void OnSOC2ValueChanged(object a, EventArgs b)
		{
			this.AdjustSocRange(editSOC2, editSOC1, false);
		}

		private void OnSOC1ValueChanged(object a, EventArgs b)
		{
			this.AdjustSocRange(editSOC2, editSOC1, true);
		}

		private void OnSOC4ValueChanged(object a, EventArgs b)
		{
			this.AdjustSocRange(editSOC4, editSOC3, false);
		}

		private void OnSOC3ValueChanged(object a, EventArgs b)
		{
			this.AdjustSocRange(editSOC4, editSOC3, true);
		}

        #endregion
        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

		#endregion

		#region Komponentendesigner

		/// <summary>Required method for Designer support - do not modify
		/// the contents of this method with the code editor.</summary>
		private void InitializeComponent()
        {
            ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucPrioritaet));
			var incr = new Infragistics.Shared.DateTimeIncrement();
			var incr2 = new Infragistics.Shared.DateTimeIncrement();
            this.pnlChart = new System.Windows.Forms.Panel();
            this.editZeit3Label = new System.Windows.Forms.Label();
            this.editZeit2Label = new System.Windows.Forms.Label();
            this.editZeit1Label = new System.Windows.Forms.Label();
            this.lblSOC4 = new System.Windows.Forms.Label();
            this.lblSOC2 = new System.Windows.Forms.Label();
            this.lblSOC1 = new System.Windows.Forms.Label();
            this.lblSOC3 = new System.Windows.Forms.Label();
            this.editSOC2 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editSOC4 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editSOC3 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editSOC1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tlpMain = new System.Windows.Forms.TableLayoutPanel();
            this.grpPrio = new Infragistics.Win.Misc.UltraGroupBox();
            this.tlpPrio = new System.Windows.Forms.TableLayoutPanel();
            this.grpZeit2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.tlpZeit2 = new System.Windows.Forms.TableLayoutPanel();
            this.lblSOC3Unit = new System.Windows.Forms.Label();
            this.editZeit2 = new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit();
            this.lblSOC4Unit = new System.Windows.Forms.Label();
            this.lblZeit2 = new System.Windows.Forms.Label();
            this.grpZeit1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.tlpZeit1 = new System.Windows.Forms.TableLayoutPanel();
            this.lblZeit1 = new System.Windows.Forms.Label();
            this.editZeit1 = new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit();
            this.lblSOC2Unit = new System.Windows.Forms.Label();
            this.lblSOC1Unit = new System.Windows.Forms.Label();
            this.grboxCharge = new Infragistics.Win.Misc.UltraGroupBox();
            this.ckbLastSt = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.tlpLast = new System.Windows.Forms.TableLayoutPanel();
            this.lblStartschwelle = new System.Windows.Forms.Label();
            this.lblStoppschwelleUnit = new System.Windows.Forms.Label();
            this.lblStoppschwelle = new System.Windows.Forms.Label();
            this.lblStartschwelleUnit = new System.Windows.Forms.Label();
            this.editStartschwelle = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editStoppschwelle = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            ((System.ComponentModel.ISupportInitialize)(this.editSOC2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editSOC4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editSOC3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editSOC1)).BeginInit();
            this.tlpMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpPrio)).BeginInit();
            this.grpPrio.SuspendLayout();
            this.tlpPrio.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpZeit2)).BeginInit();
            this.grpZeit2.SuspendLayout();
            this.tlpZeit2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpZeit1)).BeginInit();
            this.grpZeit1.SuspendLayout();
            this.tlpZeit1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grboxCharge)).BeginInit();
            this.grboxCharge.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ckbLastSt)).BeginInit();
            this.tlpLast.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editStartschwelle)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editStoppschwelle)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlChart
            // 
            this.tlpPrio.SetColumnSpan(this.pnlChart, 3);
            resources.ApplyResources(this.pnlChart, HiddenStrings.HiddenStringTable.Get(297782));
            this.pnlChart.Name = HiddenStrings.HiddenStringTable.Get(297808);
            this.pnlChart.Resize += new System.EventHandler(this.OnChartPanelResize);
            // 
            // editZeit3Label
            // 
            resources.ApplyResources(this.editZeit3Label, HiddenStrings.HiddenStringTable.Get(297834));
            this.editZeit3Label.BackColor = System.Drawing.Color.Transparent;
            this.editZeit3Label.Name = HiddenStrings.HiddenStringTable.Get(297850);
            // 
            // editZeit2Label
            // 
            resources.ApplyResources(this.editZeit2Label, HiddenStrings.HiddenStringTable.Get(297866));
            this.editZeit2Label.BackColor = System.Drawing.Color.Transparent;
            this.editZeit2Label.Name = HiddenStrings.HiddenStringTable.Get(297882);
            // 
            // editZeit1Label
            // 
            resources.ApplyResources(this.editZeit1Label, HiddenStrings.HiddenStringTable.Get(297898));
            this.editZeit1Label.BackColor = System.Drawing.Color.Transparent;
            this.editZeit1Label.Name = HiddenStrings.HiddenStringTable.Get(297914);
            // 
            // lblSOC4
            // 
            resources.ApplyResources(this.lblSOC4, HiddenStrings.HiddenStringTable.Get(297930));
            this.lblSOC4.BackColor = System.Drawing.Color.White;
            this.lblSOC4.Name = HiddenStrings.HiddenStringTable.Get(297948);
            // 
            // lblSOC2
            // 
            resources.ApplyResources(this.lblSOC2, HiddenStrings.HiddenStringTable.Get(297966));
            this.lblSOC2.BackColor = System.Drawing.Color.White;
            this.lblSOC2.Name = HiddenStrings.HiddenStringTable.Get(297984);
            // 
            // lblSOC1
            // 
            resources.ApplyResources(this.lblSOC1, HiddenStrings.HiddenStringTable.Get(298002));
            this.lblSOC1.BackColor = System.Drawing.Color.White;
            this.lblSOC1.Name = HiddenStrings.HiddenStringTable.Get(298020);
            // 
            // lblSOC3
            // 
            resources.ApplyResources(this.lblSOC3, HiddenStrings.HiddenStringTable.Get(298038));
            this.lblSOC3.BackColor = System.Drawing.Color.White;
            this.lblSOC3.Name = HiddenStrings.HiddenStringTable.Get(298056);
            // 
            // editSOC2
            // 
            this.editSOC2.AlwaysInEditMode = true;
            resources.ApplyResources(this.editSOC2, HiddenStrings.HiddenStringTable.Get(298074));
            this.editSOC2.MaxValue = 100;
            this.editSOC2.MinValue = 0;
            this.editSOC2.Name = HiddenStrings.HiddenStringTable.Get(298098);
            this.editSOC2.PromptChar = ' ';
            this.editSOC2.Value = 45;
            this.editSOC2.ValueChanged += new System.EventHandler(this.OnSOC2ValueChanged);
            this.editSOC2.Validating += new System.ComponentModel.CancelEventHandler(this.OnSOC2Validating);
            // 
            // editSOC4
            // 
            this.editSOC4.AlwaysInEditMode = true;
            resources.ApplyResources(this.editSOC4, HiddenStrings.HiddenStringTable.Get(298122));
            this.editSOC4.MaxValue = 100;
            this.editSOC4.MinValue = 0;
            this.editSOC4.Name = HiddenStrings.HiddenStringTable.Get(298146);
            this.editSOC4.PromptChar = ' ';
            this.editSOC4.Value = 20;
            this.editSOC4.ValueChanged += new System.EventHandler(this.OnSOC4ValueChanged);
            this.editSOC4.Validating += new System.ComponentModel.CancelEventHandler(this.OnSOC4Validating);
            // 
            // editSOC3
            // 
            this.editSOC3.AlwaysInEditMode = true;
            resources.ApplyResources(this.editSOC3, HiddenStrings.HiddenStringTable.Get(298170));
            this.editSOC3.MaxValue = 100;
            this.editSOC3.MinValue = 0;
            this.editSOC3.Name = HiddenStrings.HiddenStringTable.Get(298196);
            this.editSOC3.PromptChar = ' ';
            this.editSOC3.Value = 50;
            this.editSOC3.ValueChanged += new System.EventHandler(this.OnSOC3ValueChanged);
            this.editSOC3.Validating += new System.ComponentModel.CancelEventHandler(this.OnSOC3Validating);
            // 
            // editSOC1
            // 
            this.editSOC1.AlwaysInEditMode = true;
            resources.ApplyResources(this.editSOC1, HiddenStrings.HiddenStringTable.Get(298222));
            this.editSOC1.MaxValue = 100;
            this.editSOC1.MinValue = 0;
            this.editSOC1.Name = HiddenStrings.HiddenStringTable.Get(298248);
            this.editSOC1.PromptChar = ' ';
            this.editSOC1.Value = 75;
            this.editSOC1.ValueChanged += new System.EventHandler(this.OnSOC1ValueChanged);
            this.editSOC1.Validating += new System.ComponentModel.CancelEventHandler(this.OnSOC1Validating);
            // 
            // tlpMain
            // 
            this.tlpMain.AllowDrop = true;
            this.tlpMain.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.tlpMain, HiddenStrings.HiddenStringTable.Get(298274));
            this.tlpMain.Controls.Add(this.grpPrio, 0, 0);
            this.tlpMain.Controls.Add(this.grboxCharge, 4, 0);
            this.tlpMain.Name = HiddenStrings.HiddenStringTable.Get(298312);
            this.tlpMain.SetColumnSpan(this.grpPrio, 3);
            // 
            // grpPrio
            // 
            this.grpPrio.Controls.Add(this.tlpPrio);
            resources.ApplyResources(this.grpPrio, HiddenStrings.HiddenStringTable.Get(298350));
            this.grpPrio.Name = HiddenStrings.HiddenStringTable.Get(298378);
            // 
            // tlpPrio
            // 
            resources.ApplyResources(this.tlpPrio, HiddenStrings.HiddenStringTable.Get(298406));
            this.tlpPrio.Controls.Add(this.grpZeit2, 3, 3);
            this.tlpPrio.Controls.Add(this.pnlChart, 1, 1);
            this.tlpPrio.Controls.Add(this.grpZeit1, 1, 3);
            this.tlpPrio.Name = HiddenStrings.HiddenStringTable.Get(298444);
            // 
            // grpZeit2
            // 
            this.grpZeit2.Controls.Add(this.tlpZeit2);
            resources.ApplyResources(this.grpZeit2, HiddenStrings.HiddenStringTable.Get(298482));
            this.grpZeit2.Name = HiddenStrings.HiddenStringTable.Get(298506);
            // 
            // tlpZeit2
            // 
            resources.ApplyResources(this.tlpZeit2, HiddenStrings.HiddenStringTable.Get(298530));
            this.tlpZeit2.Controls.Add(this.lblSOC3Unit, 3, 3);
            this.tlpZeit2.Controls.Add(this.editZeit2, 2, 1);
            this.tlpZeit2.Controls.Add(this.lblSOC4Unit, 3, 2);
            this.tlpZeit2.Controls.Add(this.lblZeit2, 1, 1);
            this.tlpZeit2.Controls.Add(this.editSOC3, 2, 3);
            this.tlpZeit2.Controls.Add(this.lblSOC4, 1, 2);
            this.tlpZeit2.Controls.Add(this.editSOC4, 2, 2);
            this.tlpZeit2.Controls.Add(this.lblSOC3, 1, 3);
            this.tlpZeit2.Name = HiddenStrings.HiddenStringTable.Get(298568);
            // 
            // lblSOC3Unit
            // 
            resources.ApplyResources(this.lblSOC3Unit, HiddenStrings.HiddenStringTable.Get(298606));
            this.lblSOC3Unit.BackColor = System.Drawing.Color.White;
            this.lblSOC3Unit.Name = HiddenStrings.HiddenStringTable.Get(298622);
            // 
            // editZeit2
            // 
            resources.ApplyResources(this.editZeit2, HiddenStrings.HiddenStringTable.Get(298638));
            this.tlpZeit2.SetColumnSpan(this.editZeit2, 2);
            this.editZeit2.EditAs = (Infragistics.Win.UltraWinMaskedEdit.EditAsType)8;
            this.editZeit2.InputMask = HiddenStrings.HiddenStringTable.Get(298660);
            this.editZeit2.Name = HiddenStrings.HiddenStringTable.Get(298684);
            this.editZeit2.PromptChar = ' ';
            this.editZeit2.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnRight;
            this.editZeit2.SpinButtonStyle = (Infragistics.Win.UIElementButtonStyle)10;
			incr.Minutes = TimeStepMinutes;
			this.editZeit2.SpinIncrement = incr;
            this.editZeit2.MaskValidationError += new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.MaskValidationErrorEventHandler(this.OnMaskValidationError);
			this.editZeit2.ValueChanged += new System.EventHandler(this.OnZeit2ValueChanged);
			this.editZeit2.Leave += new System.EventHandler(this.OnZeit2Leave);
			// 
			// lblSOC4Unit
			// 
			resources.ApplyResources(this.lblSOC4Unit, HiddenStrings.HiddenStringTable.Get(298706));
			this.lblSOC4Unit.BackColor = System.Drawing.Color.White;
			this.lblSOC4Unit.Name = HiddenStrings.HiddenStringTable.Get(298732);
			// 
			// lblZeit2
			// 
			resources.ApplyResources(this.lblZeit2, HiddenStrings.HiddenStringTable.Get(298758));
			this.lblZeit2.Name = HiddenStrings.HiddenStringTable.Get(298788);
			// 
			// grpZeit1
			// 
			this.grpZeit1.Controls.Add(this.tlpZeit1);
			resources.ApplyResources(this.grpZeit1, HiddenStrings.HiddenStringTable.Get(298818));
			this.grpZeit1.Name = HiddenStrings.HiddenStringTable.Get(298842);
			// 
			// tlpZeit1
			// 
			resources.ApplyResources(this.tlpZeit1, HiddenStrings.HiddenStringTable.Get(298866));
			this.tlpZeit1.Controls.Add(this.lblZeit1, 1, 1);
			this.tlpZeit1.Controls.Add(this.editZeit1, 2, 1);
			this.tlpZeit1.Controls.Add(this.editSOC1, 2, 3);
			this.tlpZeit1.Controls.Add(this.editSOC2, 2, 2);
			this.tlpZeit1.Controls.Add(this.lblSOC2, 1, 2);
			this.tlpZeit1.Controls.Add(this.lblSOC1, 1, 3);
			this.tlpZeit1.Controls.Add(this.lblSOC2Unit, 3, 2);
			this.tlpZeit1.Controls.Add(this.lblSOC1Unit, 3, 3);
			this.tlpZeit1.Name = HiddenStrings.HiddenStringTable.Get(298904);
			// 
			// lblZeit1
			// 
			resources.ApplyResources(this.lblZeit1, HiddenStrings.HiddenStringTable.Get(298942));
			this.lblZeit1.Name = HiddenStrings.HiddenStringTable.Get(298972);
			// 
			// editZeit1
			// 
			resources.ApplyResources(this.editZeit1, HiddenStrings.HiddenStringTable.Get(299002));
			this.tlpZeit1.SetColumnSpan(this.editZeit1, 2);
			this.editZeit1.EditAs = (Infragistics.Win.UltraWinMaskedEdit.EditAsType)8;
			this.editZeit1.InputMask = HiddenStrings.HiddenStringTable.Get(299024);
			this.editZeit1.Name = HiddenStrings.HiddenStringTable.Get(299048);
			this.editZeit1.PromptChar = ' ';
			this.editZeit1.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnRight;
			this.editZeit1.SpinButtonStyle = (Infragistics.Win.UIElementButtonStyle)10;
			incr2.Minutes = TimeStepMinutes;
			this.editZeit1.SpinIncrement = incr2;
			this.editZeit1.MaskValidationError += new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.MaskValidationErrorEventHandler(this.OnMaskValidationError);
			this.editZeit1.ValueChanged += new System.EventHandler(this.OnZeit1ValueChanged);
			this.editZeit1.Leave += new System.EventHandler(this.OnZeit1Leave);
			// 
			// lblSOC2Unit
			// 
			resources.ApplyResources(this.lblSOC2Unit, HiddenStrings.HiddenStringTable.Get(299070));
			this.lblSOC2Unit.BackColor = System.Drawing.Color.White;
			this.lblSOC2Unit.Name = HiddenStrings.HiddenStringTable.Get(299094);
			// 
			// lblSOC1Unit
			// 
			resources.ApplyResources(this.lblSOC1Unit, HiddenStrings.HiddenStringTable.Get(299118));
			this.lblSOC1Unit.BackColor = System.Drawing.Color.White;
			this.lblSOC1Unit.Name = HiddenStrings.HiddenStringTable.Get(299144);
			// 
			// grboxCharge
			// 
			this.grboxCharge.Controls.Add(this.ckbLastSt);
			this.grboxCharge.Controls.Add(this.tlpLast);
			resources.ApplyResources(this.grboxCharge, HiddenStrings.HiddenStringTable.Get(299170));
			this.grboxCharge.Name = HiddenStrings.HiddenStringTable.Get(299214);
			// 
			// ckbLastSt
			// 
			resources.ApplyResources(this.ckbLastSt, HiddenStrings.HiddenStringTable.Get(299258));
			this.ckbLastSt.Name = HiddenStrings.HiddenStringTable.Get(299292);
			this.ckbLastSt.CheckedChanged += new System.EventHandler(this.OnLastStartCheckedChanged);
			// 
			// tlpLast
			// 
			resources.ApplyResources(this.tlpLast, HiddenStrings.HiddenStringTable.Get(299326));
			this.tlpLast.Controls.Add(this.lblStartschwelle, 1, 1);
			this.tlpLast.Controls.Add(this.lblStoppschwelleUnit, 3, 2);
			this.tlpLast.Controls.Add(this.lblStoppschwelle, 1, 2);
			this.tlpLast.Controls.Add(this.lblStartschwelleUnit, 3, 1);
			this.tlpLast.Controls.Add(this.editStartschwelle, 2, 1);
			this.tlpLast.Controls.Add(this.editStoppschwelle, 2, 2);
			this.tlpLast.Name = HiddenStrings.HiddenStringTable.Get(299364);
			// 
			// lblStartschwelle
			// 
			resources.ApplyResources(this.lblStartschwelle, HiddenStrings.HiddenStringTable.Get(299402));
			this.lblStartschwelle.Name = HiddenStrings.HiddenStringTable.Get(299426);
			// 
			// lblStoppschwelleUnit
			// 
			resources.ApplyResources(this.lblStoppschwelleUnit, HiddenStrings.HiddenStringTable.Get(299450));
			this.lblStoppschwelleUnit.Name = HiddenStrings.HiddenStringTable.Get(299470);
			// 
			// lblStoppschwelle
			// 
			resources.ApplyResources(this.lblStoppschwelle, HiddenStrings.HiddenStringTable.Get(299490));
			this.lblStoppschwelle.Name = HiddenStrings.HiddenStringTable.Get(299512);
			// 
			// lblStartschwelleUnit
			// 
			resources.ApplyResources(this.lblStartschwelleUnit, HiddenStrings.HiddenStringTable.Get(299534));
			this.lblStartschwelleUnit.Name = HiddenStrings.HiddenStringTable.Get(299554);
			// 
			// editStartschwelle
			// 
			resources.ApplyResources(this.editStartschwelle, HiddenStrings.HiddenStringTable.Get(299574));
			this.editStartschwelle.MaskInput = HiddenStrings.HiddenStringTable.Get(299610);
			this.editStartschwelle.Name = HiddenStrings.HiddenStringTable.Get(299640);
			this.editStartschwelle.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
			this.editStartschwelle.PromptChar = ' ';
			this.editStartschwelle.Validated += new System.EventHandler(this.OnStartschwelleValidated);
			// 
			// editStoppschwelle
			// 
			resources.ApplyResources(this.editStoppschwelle, HiddenStrings.HiddenStringTable.Get(299676));
			this.editStoppschwelle.MaskInput = HiddenStrings.HiddenStringTable.Get(299712);
			this.editStoppschwelle.Name = HiddenStrings.HiddenStringTable.Get(299742);
			this.editStoppschwelle.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
			this.editStoppschwelle.PromptChar = ' ';
			this.editStoppschwelle.Validated += new System.EventHandler(this.OnStoppschwelleValidated);
            // 
            // ucPrioritaet
            // 
            resources.ApplyResources(this, HiddenStrings.HiddenStringTable.Get(299778));
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tlpMain);
            this.Name = HiddenStrings.HiddenStringTable.Get(299792);
            this.Load += new System.EventHandler(this.OnControlLoad);
            ((System.ComponentModel.ISupportInitialize)(this.editSOC2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editSOC4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editSOC3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editSOC1)).EndInit();
            this.tlpMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grpPrio)).EndInit();
            this.grpPrio.ResumeLayout(false);
            this.tlpPrio.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grpZeit2)).EndInit();
            this.grpZeit2.ResumeLayout(false);
            this.tlpZeit2.ResumeLayout(false);
            this.tlpZeit2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpZeit1)).EndInit();
            this.grpZeit1.ResumeLayout(false);
            this.tlpZeit1.ResumeLayout(false);
            this.tlpZeit1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grboxCharge)).EndInit();
            this.grboxCharge.ResumeLayout(false);
            this.grboxCharge.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ckbLastSt)).EndInit();
            this.tlpLast.ResumeLayout(false);
            this.tlpLast.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editStartschwelle)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editStoppschwelle)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
