/*
 * Dialog that works out a module count from consumption inputs and writes it into the given
 * ModuleArea. The constructor shows one of two input panels, depending on whether the system has
 * consumption data. InitControls then loads limits, units and values from the ModuleArea and the
 * shared VerbrauchModel. On Berechnen, the inputs are written back and the presenter computes a
 * count. If the presenter returns a message, the dialog stays open and shows it; otherwise
 * UiToData stores the count, refreshes the view and closes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using Infragistics.Win.UltraWinEditors;
using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI {
    public class ModulAnzahlAusVerbrauchForm : Form {
        private readonly VerbrauchModel _model;
        private readonly ModuleArea _data;
        private readonly IPvFieldPresenter _presenter;
        private readonly IPvFieldView _view;
        /// <summary>
        /// Set by btnBerechnen_Click and read by UiToData.
        /// </summary>
        private int _moduleCount;

        private IContainer components = null;
        private TableLayoutPanel tableLayoutPanel1;
        private Panel pnlButtons;
        private Button btnCancel;
        private Button btnBerechnen;
        private TableLayoutPanel tableLayoutPanel2;
        private Panel pnlVerbrauch;
        private UltraNumericEditor edtAnzahlModule;
        private Label lblAnzahlModule;
        private ComboBox cbZeitRaum;
        private Label lblZeitRaum;
        private Panel pnlVorhandenerVerbrauch;
        private Panel pnlKeinVerbrauch;
        private Label lblSolarstrom;
        private UltraNumericEditor edtSolarstrom;
        private Label edtgeheizteWOhnflaeche;
        private Panel pnlMessage;
        private Label lblMassage;
        private TableLayoutPanel tableLayoutPanel3;
        private TableLayoutPanel tableLayoutPanel4;
        private Button btnHelp;
        private Label edtSolarstromEinheit;

        public ModulAnzahlAusVerbrauchForm(IPvFieldView view, IPvFieldPresenter presenter, ModuleArea data) {
            InitializeComponent();

            GuiConfig.Instance.ConfigureControls(this);
            this.tableLayoutPanel1.BackColor = ColorsPV.Instance.BackGround;

            _model = ModelClass.Instance.VerbrauchData;
            _presenter = presenter;
            _view = view;
            _data = data;
            // Exactly one of the two panels is visible: the period selector when consumption
            // exists, the solar power input otherwise.
            this.pnlVorhandenerVerbrauch.Visible = ModelClass.Instance.SystemData.HasConsumption;
            this.pnlKeinVerbrauch.Visible = !ModelClass.Instance.SystemData.HasConsumption;

            // Runs last because it reads controls built by InitializeComponent and the fields
            // assigned above.
            InitControls();
        }

        private void btnHelp_Click(object sender, HelpEventArgs hlpevent) {
            new ConfigController().ShowHelp(HelpIDs.SolarDeckungsrate);
        }

        private void InitControls() {
            // These ranges from ModuleArea replace the designer bounds of 0–1000 and 0–100000.
            this.edtAnzahlModule.MinValue = _data.RatioPVToConsumption.Min.ToFloat();
            this.edtAnzahlModule.MaxValue = _data.RatioPVToConsumption.Max.ToFloat();
            this.edtSolarstrom.MinValue = _data.OwnConsumtion.Min.ToFloat();
            this.edtSolarstrom.MaxValue = _data.OwnConsumtion.Max.ToFloat();
            edtSolarstromEinheit.Text = _data.RatioPVToConsumption.UnitText;
            edtgeheizteWOhnflaeche.Text = _data.OwnConsumtion.UnitText;

            edtAnzahlModule.Value = _data.RatioPVToConsumption.Value;
            edtSolarstrom.Value = _data.OwnConsumtion.Value;
            cbZeitRaum.DataSource = _presenter.GetZeitRaeume();
            // The stored index must be valid for the list returned by GetZeitRaeume.
            cbZeitRaum.SelectedIndex = _model.SolarAuslegungszeitraum;

        }
        private void UiToData() {
            // A computed count of 0 is stored as 1, so at least one module is set; 5 stays 5.
            _data.ModulanzahlDirekteEingabe.Value = _moduleCount == 0 ? 1 : _moduleCount;
            _view.RefreshData();
            _view.SetInformationText();
            Close();
        }

        /// <summary>
        /// The button click brings the form to the front before showing help; the F1 handler above
        /// does not.
        /// </summary>
        private void btnHelp_Click(object sender, EventArgs e) {
            this.BringToFront();
            new ConfigController().ShowHelp(HelpIDs.SolarDeckungsrate);
        }

        /// <summary>
        /// Wired to btnCancel. Values written by an earlier Berechnen click that produced a message
        /// stay in _data and _model.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e) {
            Close();
        }

        private void btnBerechnen_Click(object sender, EventArgs e) {
            // The casts rely on both editors using NumericType.Double.
            _data.RatioPVToConsumption.Value = (double)edtAnzahlModule.Value;
            _data.OwnConsumtion.Value = (double)edtSolarstrom.Value;
            _model.SolarAuslegungszeitraum = cbZeitRaum.SelectedIndex;

            string message;
            _moduleCount = _presenter.ModulAnzahlAusVerbrauchBerechnen(cbZeitRaum.SelectedIndex, out message);

            // On a message, the editor reloads the ratio from _data, and the dialog stays open
            // with the text shown.
            if (message != null) {
                edtAnzahlModule.Value = _data.RatioPVToConsumption.Value;
                lblMassage.Text = message;
            }
            else
                UiToData();
        }

        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ModulAnzahlAusVerbrauchForm));
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.pnlButtons = new Panel();
            this.btnHelp = new Button();
            this.btnCancel = new Button();
            this.btnBerechnen = new Button();
            this.tableLayoutPanel2 = new TableLayoutPanel();
            this.pnlVerbrauch = new Panel();
            this.pnlKeinVerbrauch = new Panel();
            this.tableLayoutPanel3 = new TableLayoutPanel();
            this.edtgeheizteWOhnflaeche = new Label();
            this.edtSolarstrom = new UltraNumericEditor();
            this.lblSolarstrom = new Label();
            this.pnlVorhandenerVerbrauch = new Panel();
            this.tableLayoutPanel4 = new TableLayoutPanel();
            this.lblZeitRaum = new Label();
            this.cbZeitRaum = new ComboBox();
            this.pnlMessage = new Panel();
            this.lblMassage = new Label();
            this.edtAnzahlModule = new UltraNumericEditor();
            this.lblAnzahlModule = new Label();
            this.edtSolarstromEinheit = new Label();
            this.tableLayoutPanel1.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.pnlVerbrauch.SuspendLayout();
            this.pnlKeinVerbrauch.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            ((ISupportInitialize)this.edtSolarstrom).BeginInit();
            this.pnlVorhandenerVerbrauch.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            this.pnlMessage.SuspendLayout();
            ((ISupportInitialize)this.edtAnzahlModule).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.pnlButtons, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnHelp);
            this.pnlButtons.Controls.Add(this.btnCancel);
            this.pnlButtons.Controls.Add(this.btnBerechnen);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Image = Images.help;
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new EventHandler(this.btnHelp_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnOk_Click);
            // 
            // btnBerechnen
            // 
            resources.ApplyResources(this.btnBerechnen, "btnBerechnen");
            this.btnBerechnen.Name = "btnBerechnen";
            this.btnBerechnen.UseVisualStyleBackColor = true;
            this.btnBerechnen.Click += new EventHandler(this.btnBerechnen_Click);
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.pnlVerbrauch, 1, 2);
            this.tableLayoutPanel2.Controls.Add(this.pnlMessage, 1, 3);
            this.tableLayoutPanel2.Controls.Add(this.edtAnzahlModule, 2, 1);
            this.tableLayoutPanel2.Controls.Add(this.lblAnzahlModule, 1, 1);
            this.tableLayoutPanel2.Controls.Add(this.edtSolarstromEinheit, 3, 1);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // pnlVerbrauch
            // 
            resources.ApplyResources(this.pnlVerbrauch, "pnlVerbrauch");
            this.tableLayoutPanel2.SetColumnSpan(this.pnlVerbrauch, 3);
            this.pnlVerbrauch.Controls.Add(this.pnlKeinVerbrauch);
            this.pnlVerbrauch.Controls.Add(this.pnlVorhandenerVerbrauch);
            this.pnlVerbrauch.Name = "pnlVerbrauch";
            // 
            // pnlKeinVerbrauch
            // 
            this.pnlKeinVerbrauch.Controls.Add(this.tableLayoutPanel3);
            resources.ApplyResources(this.pnlKeinVerbrauch, "pnlKeinVerbrauch");
            this.pnlKeinVerbrauch.Name = "pnlKeinVerbrauch";
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.edtgeheizteWOhnflaeche, 2, 0);
            this.tableLayoutPanel3.Controls.Add(this.edtSolarstrom, 1, 0);
            this.tableLayoutPanel3.Controls.Add(this.lblSolarstrom, 0, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // edtgeheizteWOhnflaeche
            // 
            resources.ApplyResources(this.edtgeheizteWOhnflaeche, "edtgeheizteWOhnflaeche");
            this.edtgeheizteWOhnflaeche.Name = "edtgeheizteWOhnflaeche";
            // 
            // edtSolarstrom
            // 
            resources.ApplyResources(this.edtSolarstrom, "edtSolarstrom");
            this.edtSolarstrom.MaxValue = 100000;
            this.edtSolarstrom.MinValue = 0;
            this.edtSolarstrom.Name = "edtSolarstrom";
            this.edtSolarstrom.NumericType = NumericType.Double;
            // 
            // lblSolarstrom
            // 
            resources.ApplyResources(this.lblSolarstrom, "lblSolarstrom");
            this.lblSolarstrom.Name = "lblSolarstrom";
            // 
            // pnlVorhandenerVerbrauch
            // 
            this.pnlVorhandenerVerbrauch.Controls.Add(this.tableLayoutPanel4);
            resources.ApplyResources(this.pnlVorhandenerVerbrauch, "pnlVorhandenerVerbrauch");
            this.pnlVorhandenerVerbrauch.Name = "pnlVorhandenerVerbrauch";
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.Controls.Add(this.lblZeitRaum, 0, 0);
            this.tableLayoutPanel4.Controls.Add(this.cbZeitRaum, 1, 0);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            // 
            // lblZeitRaum
            // 
            resources.ApplyResources(this.lblZeitRaum, "lblZeitRaum");
            this.lblZeitRaum.Name = "lblZeitRaum";
            // 
            // cbZeitRaum
            // 
            resources.ApplyResources(this.cbZeitRaum, "cbZeitRaum");
            this.cbZeitRaum.FormattingEnabled = true;
            this.cbZeitRaum.Name = "cbZeitRaum";
            // 
            // pnlMessage
            // 
            this.tableLayoutPanel2.SetColumnSpan(this.pnlMessage, 3);
            this.pnlMessage.Controls.Add(this.lblMassage);
            resources.ApplyResources(this.pnlMessage, "pnlMessage");
            this.pnlMessage.Name = "pnlMessage";
            // 
            // lblMassage
            // 
            resources.ApplyResources(this.lblMassage, "lblMassage");
            this.lblMassage.Name = "lblMassage";
            // 
            // edtAnzahlModule
            // 
            resources.ApplyResources(this.edtAnzahlModule, "edtAnzahlModule");
            this.edtAnzahlModule.MaskInput = "nnnn.nn";
            this.edtAnzahlModule.MaxValue = 1000d;
            this.edtAnzahlModule.MinValue = 0;
            this.edtAnzahlModule.Name = "edtAnzahlModule";
            this.edtAnzahlModule.NumericType = NumericType.Double;
            this.edtAnzahlModule.PromptChar = ' ';
            // 
            // lblAnzahlModule
            // 
            resources.ApplyResources(this.lblAnzahlModule, "lblAnzahlModule");
            this.lblAnzahlModule.Name = "lblAnzahlModule";
            // 
            // edtSolarstromEinheit
            // 
            resources.ApplyResources(this.edtSolarstromEinheit, "edtSolarstromEinheit");
            this.edtSolarstromEinheit.Name = "edtSolarstromEinheit";
            // 
            // ModulAnzahlAusVerbrauchForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ModulAnzahlAusVerbrauchForm";
            this.HelpRequested += new HelpEventHandler(this.btnHelp_Click);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.pnlVerbrauch.ResumeLayout(false);
            this.pnlKeinVerbrauch.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            ((ISupportInitialize)this.edtSolarstrom).EndInit();
            this.pnlVorhandenerVerbrauch.ResumeLayout(false);
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel4.PerformLayout();
            this.pnlMessage.ResumeLayout(false);
            this.pnlMessage.PerformLayout();
            ((ISupportInitialize)this.edtAnzahlModule).EndInit();
            this.ResumeLayout(false);
        }
    }
}
