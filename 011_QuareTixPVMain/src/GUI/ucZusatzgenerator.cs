/*
 * Shows the backup generator held in the shared model, lets the user set its target current or
 * swap the unit, and draws bar charts for current and continuous power. LoadPage binds the current
 * editor and then calls LoadAndBindData. That method takes the shared generator data, builds a
 * controller from it and the consumption data, and fills the labels, the priority panel and both
 * charts. Editing the current writes it back to the model and redraws the current chart, and
 * resizing a panel redraws its chart. Both chart methods return early until LoadAndBindData has
 * set the controller, so resize events raised during designer setup draw nothing.
 */
#region Using

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;

using QuareTix.Common;
using QuareTix.PV.Main.BackUpGenerator;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Main.WorkflowManager;

using QuareTix.PV.Calculation;

using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;

#endregion

namespace QuareTix.PV.Main.GUI
{
    public class ucZusatzgenerator : Page
    {
        #region Membervariablen

        /// <summary>
        /// Shared generator data taken from ModelClass.Instance in LoadAndBindData; the labels,
        /// charts and handlers read and write through it.
        /// </summary>
        private ZusatzgeneratorModel model;

        /// <summary>
        /// Supplies the current and power bounds for the charts and the filter for the selection
        /// view; it is null until LoadAndBindData runs, and the chart methods check for that.
        /// </summary>
        private IZusatzgeneratorController controller;

        #endregion

        #region Dispose

        private IContainer components = null;

        /// <summary>
        /// Designer components are released only on an explicit Dispose(true); the base class
        /// handles the rest.
        /// </summary>
        protected override void Dispose(Boolean disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Constructors

        /// <summary>
        /// The caption goes to the Page base; only the controls are built here, and no data is read
        /// until LoadPage.
        /// </summary>
        public ucZusatzgenerator(string caption) : base(caption)
        {
            this.InitializeComponent();
        }

        #endregion

        #region Methodendeklarationen

        public override void LoadPage()
        {
            base.LoadPage();
            // Binds the editor's DataContext to the Value of the model's current setting;
            // LoadAndBindData then binds the editor's Value itself.
            SetOrResetDataBinding(this.neSollstromGeneratorAuswahl, new System.Windows.Forms.Binding("DataContext", ModelClass.Instance.ZusatzgeneratorData.Generatorstrom, "Value"));
            this.LoadAndBindData();
        }

        private void LoadAndBindData()
        {
            model = ModelClass.Instance.ZusatzgeneratorData;
            // A new controller is built on each load, so its bounds follow the model and
            // consumption data as they are now.
            controller = new ZusatzgeneratorController(model, ModelClass.Instance.VerbrauchData);
            // The editor's upper limit is five times the continuous current, for example 20 A
            // gives 100 A, and it is set before the value is assigned.
            neSollstromGeneratorAuswahl.MaxValue = model.Dauerstrom*5;
            neSollstromGeneratorAuswahl.Value = model.Generatorstrom.Value;
            SetOrResetDataBinding(neSollstromGeneratorAuswahl, new System.Windows.Forms.Binding("Value", model.Generatorstrom, "Value"));
            // Cleared first so that loading again does not stack a second priority control.
            ucPrioritaetGeneratorAuswahl.Controls.Clear();
            var prioritaeten = new ucPrioritaet(model.SOCStart, Resources.RS_LadezustandsabhaengigerStart, true){Dock = DockStyle.Fill};      
            ucPrioritaetGeneratorAuswahl.Controls.Add(prioritaeten);
            SetzeMeldungen();
            ErrorController.Instance.CollectErrorsAndSend();
            UpdateStatus();
            ZeichneGeneratorleistungsbild();
            ZeichneGeneratorstrombild();
        }
       
        private void SetzeMeldungen()
        {
            labelGeneratorAuswahlBezeichnung.Text = $"{Resources.RS_Typ}: {model.Parameter.Name}";
            // Power is shown rounded to two places, for example 5.456 becomes "5.46 kW".
            labelGeneratorAuswahlKwp.Text = $"{Resources.RS_Leistung}: {model.Dauerleistung_GesamtPhasen.Round(2)} kW";
        }

        /// <summary>
        /// Resets the target current to the new unit's continuous current. ReadValue pulls that
        /// value into the editor because the model was changed directly rather than through the
        /// bound control.
        /// </summary>
        private void OnGeneratorAuswahlButton_Click()
        {
            neSollstromGeneratorAuswahl.MaxValue = model.Dauerstrom*5;
            model.Generatorstrom.Value = model.Dauerstrom;
            neSollstromGeneratorAuswahl.DataBindings["Value"].ReadValue();
            ZeichneGeneratorstrombild();
        }
        
        private void ZeichneGeneratorstrombild()
		{
            if (controller == null) return;
		    // The scale runs to 120% of MaxStrom, and the design band spans MinStrom to MaxStrom.
		    // For example, MinStrom 10 and MaxStrom 50 give a 0–60 scale with a 10–50 band.
		    var balkenPainter = new BalkenPainter(pictureBoxStrombildGeneratorAuswahl.Width, pictureBoxStrombildGeneratorAuswahl.Height)
                                     {
                                         WithHeader = true,
                                         TitelGrafik = Resources.RS_Generatorstrom + " [A]",
                                         MinimaleZeichengroesse = 0,
                                         MaximaleZeichengroesse = controller.MaxStrom * 1.2,
                                         MinimalerWert = 0,
                                         StartwertAuslegung = controller.MinStrom,
                                         SpanneDesAuslegungsbereiches = controller.MaxStrom - controller.MinStrom,
                                         SpanneDerWerte = controller.MaxStrom * 1.2,
                                         StartwertToleranz = 0,
                                         SpanneDesToleranzbereiches = controller.MaxStrom * 1.2
                                     };
		    // The marker sits at the editor's value, and its label is rounded to one decimal, so
		    // 12.34 shows "12.3".
		    var wertMitLinie = new WertMitLinie {AbstandAufSkala = neSollstromGeneratorAuswahl.Value.ToFloat(), Text = Math.Round(neSollstromGeneratorAuswahl.Value.ToFloat(), 1).ToString()};
		    balkenPainter.WerteListe.Add(wertMitLinie);
			// The old image is kept and disposed only after the new one is assigned, so the
			// picture box never holds a disposed bitmap.
			var altesBild = pictureBoxStrombildGeneratorAuswahl.Image;
			pictureBoxStrombildGeneratorAuswahl.Image = balkenPainter.PaintBar();
			altesBild?.Dispose();
		}

        private void ZeichneGeneratorleistungsbild()
		{
            if (controller == null) return;
	        BalkenPainter balkenPainter;
			// A nonzero MinLeistung gives a recommended band from MinEmpLeistung to MaxEmpLeistung
			// and a tolerance band from MinLeistung to MaxLeistung, on a scale up to 1.2 ×
			// MaxLeistung.
			if (controller.MinLeistung != 0)
			{
			    balkenPainter = new BalkenPainter(pictureBoxLeistungsbildGeneratorAuswahl.Width, pictureBoxLeistungsbildGeneratorAuswahl.Height)
			                        {
			                            WithHeader = true,
			                            TitelGrafik = Resources.RS_Dauerleistung + " [kW]",
			                            MinimaleZeichengroesse = 0,
			                            MaximaleZeichengroesse = controller.MaxLeistung * 1.2,
			                            MinimalerWert = 0,
			                            StartwertAuslegung = controller.MinEmpLeistung,
			                            SpanneDesAuslegungsbereiches = controller.MaxEmpLeistung - controller.MinEmpLeistung,
			                            SpanneDerWerte = controller.MaxLeistung * 1.2,
			                            StartwertToleranz = controller.MinLeistung,
			                            SpanneDesToleranzbereiches = controller.MaxLeistung - controller.MinLeistung
			                        };
			}
			else
			{
			    // Otherwise the scale is taken from the unit's own continuous power, for example
			    // 10 kW gives 0–12 kW, with no design band and a tolerance band over the whole
			    // scale.
			    balkenPainter = new BalkenPainter(pictureBoxLeistungsbildGeneratorAuswahl.Width, pictureBoxLeistungsbildGeneratorAuswahl.Height)
			                        {
			                            WithHeader = true,
			                            TitelGrafik = Resources.RS_Dauerleistung + " [kW]",
			                            MinimaleZeichengroesse = 0,
			                            MaximaleZeichengroesse = model.Dauerleistung_GesamtPhasen * 1.2,
			                            MinimalerWert = 0,
			                            SpanneDerWerte = model.Dauerleistung_GesamtPhasen * 1.2,
			                            StartwertToleranz = 0,
			                            SpanneDesToleranzbereiches = model.Dauerleistung_GesamtPhasen * 1.2
			                        };
			}
		    // The marker shows the continuous power rounded to one decimal, so it does not depend
		    // on the target current.
		    var wertMitLinie = new WertMitLinie {AbstandAufSkala = Math.Round(model.Dauerleistung_GesamtPhasen, 1), Text = Math.Round(model.Dauerleistung_GesamtPhasen, 1).ToString()};
		    balkenPainter.WerteListe.Add(wertMitLinie);
			pictureBoxLeistungsbildGeneratorAuswahl.Image = balkenPainter.PaintBar();
		}

        private void pictureBoxGeneratorAuswahlInfo_Click(object sender, EventArgs e)
        {
            var dbViewLoader = new PVDBViewLoader();
            // Opens the info view for the parameters of the unit selected now.
            dbViewLoader.LoadGeneratorEditViewInfo(model.Parameter);
        }

        private void buttonGeneratorAuswahlWechseln_Click(object sender, EventArgs e)
        {
            var test = new List<Guid>() { model.Parameter.ID };
            bool changes = false;
            var dbViewLoader = new PVDBViewLoader();
            // The current unit's ID goes to the selection view, which reports by ref whether the
            // user changed anything; GetFilter(true) limits the units offered.
            var genList = dbViewLoader.LoadGeneratorView(false, test, ref changes, controller.GetFilter(true));
            // The unit is replaced, and the current reset to its continuous current, only when the
            // selection view reports a change; closing without a change keeps the unit and current.
            if (changes)
            {
                model.Parameter = genList.FirstOrDefault();
                OnGeneratorAuswahlButton_Click();
            }
            // The power chart, errors, labels and status are refreshed whether or not the unit
            // changed.
            ZeichneGeneratorleistungsbild();
            ErrorController.Instance.CollectErrorsAndSend();
            SetzeMeldungen();
            UpdateStatus();
        }

        private void panelLeistungsbildGeneratorAuswahl_Resize(object sender, EventArgs e)
        {
            ZeichneGeneratorleistungsbild();
        }

        private void panelStrombildGeneratorAuswahl_Resize(object sender, EventArgs e)
        {
            ZeichneGeneratorstrombild();
        }

        private void neSollstromGeneratorAuswahl_ValueChanged(object sender, EventArgs e)
        {
            // The editor's value is stored as a double and only the current chart is redrawn,
            // since the power chart does not use this value.
            model.Generatorstrom.Value = neSollstromGeneratorAuswahl.Value.ToDouble();
            ZeichneGeneratorstrombild();
        }
        
        #endregion
        
        #region Component Designer generated code

        /// <summary>
        /// Designer layout: it places the controls in the table panels, applies the resx resources
        /// and connects the click, resize and value-changed handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucZusatzgenerator));
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.tableLayoutPanelMaster = new System.Windows.Forms.TableLayoutPanel();
            this.ucGeneratorAuswahlBelastung = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelGeneratorAuswahlBelastung = new System.Windows.Forms.TableLayoutPanel();
            this.panelGeneratorAuswahlzeilen = new System.Windows.Forms.Panel();
            this.pictureBoxGeneratorAuswahlInfo = new System.Windows.Forms.PictureBox();
            this.labelGeneratorAuswahlKwp = new System.Windows.Forms.Label();
            this.labelGeneratorAuswahlBezeichnung = new System.Windows.Forms.Label();
            this.buttonGeneratorAuswahlWechseln = new System.Windows.Forms.Button();
            this.panelStrombildGeneratorAuswahl = new System.Windows.Forms.Panel();
            this.pictureBoxStrombildGeneratorAuswahl = new System.Windows.Forms.PictureBox();
            this.panelLeistungsbildGeneratorAuswahl = new System.Windows.Forms.Panel();
            this.pictureBoxLeistungsbildGeneratorAuswahl = new System.Windows.Forms.PictureBox();
            this.lbl_Auslegungsleistung = new System.Windows.Forms.Label();
            this.panelSollstromGeneratorAuswahl = new System.Windows.Forms.Panel();
            this.neSollstromGeneratorAuswahl = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lbl_Sollstrom = new System.Windows.Forms.Label();
            this.lbl_Benoetigt = new System.Windows.Forms.Label();
            this.ucPrioritaetGeneratorAuswahl = new System.Windows.Forms.Panel();
            this.tableLayoutPanelMaster.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ucGeneratorAuswahlBelastung)).BeginInit();
            this.ucGeneratorAuswahlBelastung.SuspendLayout();
            this.tableLayoutPanelGeneratorAuswahlBelastung.SuspendLayout();
            this.panelGeneratorAuswahlzeilen.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxGeneratorAuswahlInfo)).BeginInit();
            this.panelStrombildGeneratorAuswahl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStrombildGeneratorAuswahl)).BeginInit();
            this.panelLeistungsbildGeneratorAuswahl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxLeistungsbildGeneratorAuswahl)).BeginInit();
            this.panelSollstromGeneratorAuswahl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.neSollstromGeneratorAuswahl)).BeginInit();
            this.SuspendLayout();
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "navigation_main1.ico");
            this.imageList.Images.SetKeyName(1, "software_code.ico");
            this.imageList.Images.SetKeyName(2, "generator1.ico");
            this.imageList.Images.SetKeyName(3, "pb_redo.gif");
            // 
            // tableLayoutPanelMaster
            // 
            resources.ApplyResources(this.tableLayoutPanelMaster, "tableLayoutPanelMaster");
            this.tableLayoutPanelMaster.Controls.Add(this.ucGeneratorAuswahlBelastung, 1, 2);
            this.tableLayoutPanelMaster.Controls.Add(this.ucPrioritaetGeneratorAuswahl, 1, 3);
            this.tableLayoutPanelMaster.Name = "tableLayoutPanelMaster";
            // 
            // ucGeneratorAuswahlBelastung
            // 
            this.tableLayoutPanelMaster.SetColumnSpan(this.ucGeneratorAuswahlBelastung, 2);
            this.ucGeneratorAuswahlBelastung.Controls.Add(this.tableLayoutPanelGeneratorAuswahlBelastung);
            resources.ApplyResources(this.ucGeneratorAuswahlBelastung, "ucGeneratorAuswahlBelastung");
            this.ucGeneratorAuswahlBelastung.Name = "ucGeneratorAuswahlBelastung";
            // 
            // tableLayoutPanelGeneratorAuswahlBelastung
            // 
            resources.ApplyResources(this.tableLayoutPanelGeneratorAuswahlBelastung, "tableLayoutPanelGeneratorAuswahlBelastung");
            this.tableLayoutPanelGeneratorAuswahlBelastung.Controls.Add(this.panelGeneratorAuswahlzeilen, 2, 1);
            this.tableLayoutPanelGeneratorAuswahlBelastung.Controls.Add(this.buttonGeneratorAuswahlWechseln, 4, 1);
            this.tableLayoutPanelGeneratorAuswahlBelastung.Controls.Add(this.panelStrombildGeneratorAuswahl, 2, 5);
            this.tableLayoutPanelGeneratorAuswahlBelastung.Controls.Add(this.panelLeistungsbildGeneratorAuswahl, 2, 7);
            this.tableLayoutPanelGeneratorAuswahlBelastung.Controls.Add(this.lbl_Auslegungsleistung, 1, 1);
            this.tableLayoutPanelGeneratorAuswahlBelastung.Controls.Add(this.panelSollstromGeneratorAuswahl, 2, 3);
            this.tableLayoutPanelGeneratorAuswahlBelastung.Controls.Add(this.lbl_Benoetigt, 1, 3);
            this.tableLayoutPanelGeneratorAuswahlBelastung.Name = "tableLayoutPanelGeneratorAuswahlBelastung";
            // 
            // panelGeneratorAuswahlzeilen
            // 
            this.panelGeneratorAuswahlzeilen.Controls.Add(this.pictureBoxGeneratorAuswahlInfo);
            this.panelGeneratorAuswahlzeilen.Controls.Add(this.labelGeneratorAuswahlKwp);
            this.panelGeneratorAuswahlzeilen.Controls.Add(this.labelGeneratorAuswahlBezeichnung);
            resources.ApplyResources(this.panelGeneratorAuswahlzeilen, "panelGeneratorAuswahlzeilen");
            this.panelGeneratorAuswahlzeilen.Name = "panelGeneratorAuswahlzeilen";
            // 
            // pictureBoxGeneratorAuswahlInfo
            // 
            this.pictureBoxGeneratorAuswahlInfo.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pictureBoxGeneratorAuswahlInfo.Image = Images.meldungen_info;
            resources.ApplyResources(this.pictureBoxGeneratorAuswahlInfo, "pictureBoxGeneratorAuswahlInfo");
            this.pictureBoxGeneratorAuswahlInfo.Name = "pictureBoxGeneratorAuswahlInfo";
            this.pictureBoxGeneratorAuswahlInfo.TabStop = false;
            this.pictureBoxGeneratorAuswahlInfo.Click += new System.EventHandler(this.pictureBoxGeneratorAuswahlInfo_Click);
            // 
            // labelGeneratorAuswahlKwp
            // 
            resources.ApplyResources(this.labelGeneratorAuswahlKwp, "labelGeneratorAuswahlKwp");
            this.labelGeneratorAuswahlKwp.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.labelGeneratorAuswahlKwp.Name = "labelGeneratorAuswahlKwp";
            // 
            // labelGeneratorAuswahlBezeichnung
            // 
            this.labelGeneratorAuswahlBezeichnung.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(this.labelGeneratorAuswahlBezeichnung, "labelGeneratorAuswahlBezeichnung");
            this.labelGeneratorAuswahlBezeichnung.Name = "labelGeneratorAuswahlBezeichnung";
            // 
            // buttonGeneratorAuswahlWechseln
            // 
            this.tableLayoutPanelGeneratorAuswahlBelastung.SetColumnSpan(this.buttonGeneratorAuswahlWechseln, 2);
            this.buttonGeneratorAuswahlWechseln.Image = Images.generator1;
            resources.ApplyResources(this.buttonGeneratorAuswahlWechseln, "buttonGeneratorAuswahlWechseln");
            this.buttonGeneratorAuswahlWechseln.Name = "buttonGeneratorAuswahlWechseln";
            this.buttonGeneratorAuswahlWechseln.UseVisualStyleBackColor = true;
            this.buttonGeneratorAuswahlWechseln.Click += new System.EventHandler(this.buttonGeneratorAuswahlWechseln_Click);
            // 
            // panelStrombildGeneratorAuswahl
            // 
            this.tableLayoutPanelGeneratorAuswahlBelastung.SetColumnSpan(this.panelStrombildGeneratorAuswahl, 4);
            this.panelStrombildGeneratorAuswahl.Controls.Add(this.pictureBoxStrombildGeneratorAuswahl);
            resources.ApplyResources(this.panelStrombildGeneratorAuswahl, "panelStrombildGeneratorAuswahl");
            this.panelStrombildGeneratorAuswahl.Name = "panelStrombildGeneratorAuswahl";
            this.panelStrombildGeneratorAuswahl.Resize += new System.EventHandler(this.panelStrombildGeneratorAuswahl_Resize);
            // 
            // pictureBoxStrombildGeneratorAuswahl
            // 
            resources.ApplyResources(this.pictureBoxStrombildGeneratorAuswahl, "pictureBoxStrombildGeneratorAuswahl");
            this.pictureBoxStrombildGeneratorAuswahl.Name = "pictureBoxStrombildGeneratorAuswahl";
            this.pictureBoxStrombildGeneratorAuswahl.TabStop = false;
            // 
            // panelLeistungsbildGeneratorAuswahl
            // 
            this.tableLayoutPanelGeneratorAuswahlBelastung.SetColumnSpan(this.panelLeistungsbildGeneratorAuswahl, 4);
            this.panelLeistungsbildGeneratorAuswahl.Controls.Add(this.pictureBoxLeistungsbildGeneratorAuswahl);
            resources.ApplyResources(this.panelLeistungsbildGeneratorAuswahl, "panelLeistungsbildGeneratorAuswahl");
            this.panelLeistungsbildGeneratorAuswahl.Name = "panelLeistungsbildGeneratorAuswahl";
            this.panelLeistungsbildGeneratorAuswahl.Resize += new System.EventHandler(this.panelLeistungsbildGeneratorAuswahl_Resize);
            // 
            // pictureBoxLeistungsbildGeneratorAuswahl
            // 
            resources.ApplyResources(this.pictureBoxLeistungsbildGeneratorAuswahl, "pictureBoxLeistungsbildGeneratorAuswahl");
            this.pictureBoxLeistungsbildGeneratorAuswahl.Name = "pictureBoxLeistungsbildGeneratorAuswahl";
            this.pictureBoxLeistungsbildGeneratorAuswahl.TabStop = false;
            // 
            // lbl_Auslegungsleistung
            // 
            resources.ApplyResources(this.lbl_Auslegungsleistung, "lbl_Auslegungsleistung");
            this.lbl_Auslegungsleistung.Name = "lbl_Auslegungsleistung";
            // 
            // panelSollstromGeneratorAuswahl
            // 
            this.panelSollstromGeneratorAuswahl.Controls.Add(this.neSollstromGeneratorAuswahl);
            this.panelSollstromGeneratorAuswahl.Controls.Add(this.lbl_Sollstrom);
            resources.ApplyResources(this.panelSollstromGeneratorAuswahl, "panelSollstromGeneratorAuswahl");
            this.panelSollstromGeneratorAuswahl.Name = "panelSollstromGeneratorAuswahl";
            // 
            // neSollstromGeneratorAuswahl
            // 
            resources.ApplyResources(this.neSollstromGeneratorAuswahl, "neSollstromGeneratorAuswahl");
            this.neSollstromGeneratorAuswahl.MaskInput = "nn.nn";
            this.neSollstromGeneratorAuswahl.Name = "neSollstromGeneratorAuswahl";
            this.neSollstromGeneratorAuswahl.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.neSollstromGeneratorAuswahl.PromptChar = ' ';
            this.neSollstromGeneratorAuswahl.ValueChanged += new System.EventHandler(this.neSollstromGeneratorAuswahl_ValueChanged);
            // 
            // lbl_Sollstrom
            // 
            resources.ApplyResources(this.lbl_Sollstrom, "lbl_Sollstrom");
            this.lbl_Sollstrom.Name = "lbl_Sollstrom";
            // 
            // lbl_Benoetigt
            // 
            resources.ApplyResources(this.lbl_Benoetigt, "lbl_Benoetigt");
            this.lbl_Benoetigt.Name = "lbl_Benoetigt";
            // 
            // ucPrioritaetGeneratorAuswahl
            // 
            this.tableLayoutPanelMaster.SetColumnSpan(this.ucPrioritaetGeneratorAuswahl, 2);
            resources.ApplyResources(this.ucPrioritaetGeneratorAuswahl, "ucPrioritaetGeneratorAuswahl");
            this.ucPrioritaetGeneratorAuswahl.Name = "ucPrioritaetGeneratorAuswahl";
            // 
            // ucZusatzgenerator
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.SystemColors.HighlightText;
            this.Controls.Add(this.tableLayoutPanelMaster);
            this.Name = "ucZusatzgenerator";
            this.Tag = "ucZusatzgenerator";
            this.tableLayoutPanelMaster.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ucGeneratorAuswahlBelastung)).EndInit();
            this.ucGeneratorAuswahlBelastung.ResumeLayout(false);
            this.tableLayoutPanelGeneratorAuswahlBelastung.ResumeLayout(false);
            this.tableLayoutPanelGeneratorAuswahlBelastung.PerformLayout();
            this.panelGeneratorAuswahlzeilen.ResumeLayout(false);
            this.panelGeneratorAuswahlzeilen.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxGeneratorAuswahlInfo)).EndInit();
            this.panelStrombildGeneratorAuswahl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxStrombildGeneratorAuswahl)).EndInit();
            this.panelLeistungsbildGeneratorAuswahl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxLeistungsbildGeneratorAuswahl)).EndInit();
            this.panelSollstromGeneratorAuswahl.ResumeLayout(false);
            this.panelSollstromGeneratorAuswahl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.neSollstromGeneratorAuswahl)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
        
        private ImageList imageList;
        private TableLayoutPanel tableLayoutPanelMaster;
        private UltraGroupBox ucGeneratorAuswahlBelastung;
        private Label lbl_Benoetigt;
        private Panel ucPrioritaetGeneratorAuswahl;
        private Panel panelLeistungsbildGeneratorAuswahl;
        private Panel panelStrombildGeneratorAuswahl;
        /// <summary>
        /// Target-current editor: its Value is bound to the model, and its maximum is set to five
        /// times the continuous current on load and on each unit change.
        /// </summary>
        private UltraNumericEditor neSollstromGeneratorAuswahl;
        private Button buttonGeneratorAuswahlWechseln;
        private PictureBox pictureBoxGeneratorAuswahlInfo;
        private Label labelGeneratorAuswahlKwp;
        private Label lbl_Auslegungsleistung;
        private Label lbl_Sollstrom;
        private Label labelGeneratorAuswahlBezeichnung;
        private TableLayoutPanel tableLayoutPanelGeneratorAuswahlBelastung;
        private Panel panelGeneratorAuswahlzeilen;
        private Panel panelSollstromGeneratorAuswahl;
        private PictureBox pictureBoxStrombildGeneratorAuswahl;
        private PictureBox pictureBoxLeistungsbildGeneratorAuswahl;
    }
}
