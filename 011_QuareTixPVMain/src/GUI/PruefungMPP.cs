/*
 * A WinForms user control that shows the check of one MPP tracker as four bar charts: MPP voltage
 * range, a voltage bar with the open-circuit value, input current and input power. The constructor
 * takes one DTO. If the tracker is free, it shows a message and hides the value labels. Otherwise
 * it builds four validator objects from the same DTO, and each Validate method fills a
 * BalkenPainter with spans, limit lines and value lines, then assigns the painted image to one
 * picture box. Dispose releases those images together with the tooltip container.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Properties;
using QuareTix.Common;


#pragma warning disable 1591

namespace QuareTix.PV.Main.GUI
{
    public class PruefungMPP : UserControl
    {
        private IContainer components = null;
        private ToolTip toolTip;
        private TableLayoutPanel tableLayoutPanel1;
        private Label lIn;
        private Label lLeistung;
        private PictureBox pbIdcMax;
        private PictureBox pbUMppMinMax;
        private Label lUn2;
        private Label lFrei;
        private PictureBox pbLeistung;
        private Label lUx2;
        private PictureBox pbUQmax;
        private Label lU0;
        private Label lU02;

        public PruefungMPP(MppPruefungDTO data)
        {
            // This must run first, because it creates every label and picture box that the
            // following lines read or change; any earlier access would hit null fields.
            InitializeComponent();

            // ConfigureControls runs before the branch, so the SmallFont assignments below win
            // over whatever it set on those three labels.
            GuiConfig.Instance.ConfigureControls(this);

            // In this case no validator is built and no bar is painted; only the message label and
            // the picture boxes stay visible.
            if (data.Mpp.IsFree)
            {
                lFrei.Text = Resources.RS_DerMPPTrackerIstNichtBelegt;

                lIn.Visible = false;
                lLeistung.Visible = false;
                lUn2.Visible = false;
                lUx2.Visible = false;
                lU02.Visible = false;
                lU0.Visible = false;
            }
            else
            {
                lUx2.Font = GuiConfig.Instance.SmallFont;
                lUn2.Font = GuiConfig.Instance.SmallFont;
                lU02.Font = GuiConfig.Instance.SmallFont;

                // The four calls do not depend on one another: each builds its own validator from
                // the same DTO and sets one picture box image, and ValidateUMpp and ValidateU also
                // set labels.
                this.ValidateUMpp(new ValidateMppU(data));
                this.ValidateU(new ValidU(data));
                this.ValidateIMpp(new ValidateMppI(data));
                this.ValidatePMpp(new ValidateMppPower(data));
            }
        }

        /// <summary>
        /// Positions on the bar are given as offsets above the validator's Minimum, which the
        /// painter also receives as MinimalerWert.
        /// </summary>
        private void ValidatePMpp(ValidateMppPower prueferg)
        {
            // The painter is sized from the picture box's size at construction time, and the bar
            // is painted only once, so resizing the control later does not redraw it.
            var balken = new BalkenPainter(pbLeistung.Width, pbLeistung.Height)
            {
                SpanneDerWerte = prueferg.DifferenzPaintMaximumMinimum,
                MinimalerWert = prueferg.Minimum,
                MinimaleZeichengroesse = prueferg.Minimum,
                MaximaleZeichengroesse = prueferg.AbsolutesMaximum,
                SpanneDesAuslegungsbereiches = prueferg.DifferenzRelMaximumMinimum,
                SpanneDesToleranzbereiches = prueferg.DifferenzAbsMaximumMinimum
            };

            // Limits go into GrenzWerteListe with IstHochgesetzt set, while the checked value goes
            // into WerteListe without it, so the painter gets the two kinds of lines in separate
            // lists.
            var oGrenze = new WertMitLinie
            {
                AbstandAufSkala = prueferg.DifferenzObereGrenzeMinimum,
                IstHochgesetzt = true
            };
            oGrenze.ConcatTextAndValue(Resources.RS_MaxEingangsleistung, prueferg.ObereGrenze);
            balken.GrenzWerteListe.Add(oGrenze);

            var oPruefung = new WertMitLinie
            {
                AbstandAufSkala = prueferg.DifferenzOberePruefungMinimum
            };
            // Only the label text is rounded to one decimal; the line position uses the unrounded
            // offset from the validator.
            oPruefung.ConcatTextAndValue(Resources.RS_Leistung, prueferg.OberePruefung.Round(1));
            balken.WerteListe.Add(oPruefung);

            //paint bar and set  image
            pbLeistung.Image = balken.PaintBar();
        }

        private void ValidateU(ValidU prueferg)
        {
            // No tolerance span or start values are set here, only the design span. That span
            // equals DifferenzKleineresMaximumMinimum, the same offset used for the
            // smaller-maximum line below.
            var balken = new BalkenPainter(pbUQmax.Width, pbUQmax.Height)
            {
                SpanneDerWerte = prueferg.DifferenzPaintingMinimumMaximum,
                MinimalerWert = prueferg.MinimumForThePainting,
                SpanneDesAuslegungsbereiches = prueferg.DifferenzKleineresMaximumMinimum,
                MinimaleZeichengroesse = prueferg.MinimumForThePainting,
                MaximaleZeichengroesse = prueferg.MaximumForThePainting
            };

            var oGrenze = new WertMitLinie
            {
                AbstandAufSkala = prueferg.DifferenzMaximumuMinimum
            };
            oGrenze.ConcatTextAndValue(prueferg.MaximumText, prueferg.Maximum);
            balken.GrenzWerteListe.Add(oGrenze);

            //KleineresMaximum
            var oErweiterung = new WertMitLinie
            {
                IstHochgesetzt = true,
                AbstandAufSkala = prueferg.DifferenzKleineresMaximumMinimum
            };
            // The two limit lines differ in IstHochgesetzt: the smaller maximum is raised, the
            // first maximum is not.
            oErweiterung.ConcatTextAndValue(prueferg.TextKleineresMaximum, prueferg.KleinereMaximum);
            balken.GrenzWerteListe.Add(oErweiterung);

            //U0
            var oU = new WertMitLinie
            {
                AbstandAufSkala = prueferg.Uleer - prueferg.MinimumForThePainting,
                IstHochgesetzt = false
            };
            oU.ConcatTextAndValue(Resources.RS_U0, prueferg.Uleer.Round(1));
            balken.WerteListe.Add(oU);

            //paint bar and set  image
            pbUQmax.Image = balken.PaintBar();

            //Quellen
            lU02.Text = prueferg.Pruefstellen;
        }

        private void ValidateUMpp(ValidateMppU prueferg)
        {
            // One format resource serves both labels; only the voltage name and the check point
            // passed in differ.
            lUn2.Text = string.Format(Resources.RS_SpannungBeiGundT, Resources.RS_Umin, prueferg.UnterePruefstelle);
            lUx2.Text = string.Format(Resources.RS_SpannungBeiGundT, Resources.RS_Umax, prueferg.OberePruefstelle);

            // This bar is the only one of the four that sets StartwertAuslegung and
            // StartwertToleranz in addition to the two spans.
            var balken = new BalkenPainter(pbUMppMinMax.Width, pbUMppMinMax.Height)
            {
                SpanneDerWerte = prueferg.DifferenzPaintingMinimumMaximum,
                MinimalerWert = prueferg.MinimumForThePainting,
                MinimaleZeichengroesse = prueferg.MinimumForThePainting,
                MaximaleZeichengroesse = prueferg.MaximumForThePainting,
                StartwertAuslegung = prueferg.DifferenzRelMinimumMinimum,
                SpanneDesAuslegungsbereiches = prueferg.DifferenzRelMaximumMinimum,
                StartwertToleranz = prueferg.DifferenzAbsMinimuMinimum,
                SpanneDesToleranzbereiches = prueferg.DifferenzAbsoluteMPPSpannungen
            };

            //Untere Grenze
            var unterGrenz = new WertMitLinie
                             {
                                 AbstandAufSkala = prueferg.DifferenzUntereGrenzeMinimum,
                                 IstHochgesetzt = true
                             };
            // Both limit lines on this bar are raised, while both checked values further down are
            // not.
            unterGrenz.ConcatTextAndValue(Resources.RS_MinMPPSpannung, prueferg.UntereGrenze);
            balken.GrenzWerteListe.Add(unterGrenz);

            //Obere Grenze
            var oGrenze = new WertMitLinie
            {
                AbstandAufSkala = prueferg.DifferenzObereGrenzeMinimum,
                IstHochgesetzt = true
            };
            oGrenze.ConcatTextAndValue(Resources.RS_MaxMPPSpannung, prueferg.ObereGrenze);
            balken.GrenzWerteListe.Add(oGrenze);

            //Untere Pruefung
            var unterWert = new WertMitLinie
                            {
                                AbstandAufSkala = prueferg.DifferenzUntererWertMinimum
                            };
            unterWert.ConcatTextAndValue(Resources.RS_Umin, prueferg.UntererWert.Round(1));
            balken.WerteListe.Add(unterWert);

            //Obere Pruefung
            var oerWert = new WertMitLinie
                          {
                              AbstandAufSkala = prueferg.DifferenzObererWertMinimum
                          };
            oerWert.ConcatTextAndValue(Resources.RS_Umax, prueferg.ObererWert.Round(1));
            balken.WerteListe.Add(oerWert);

            //paint bar and set  image
            pbUMppMinMax.Image = balken.PaintBar();
        }

        private void ValidateIMpp(ValidateMppI prueferg)
        {
            // This builds the same structure as ValidatePMpp: one raised upper limit and one
            // checked value rounded to one decimal for its label.
            var balken = new BalkenPainter(pbIdcMax.Width, pbIdcMax.Height)
            {
                SpanneDerWerte = prueferg.DifferenzPaintMaximumMinimum,
                MinimalerWert = prueferg.Minimum,
                MinimaleZeichengroesse = prueferg.Minimum,
                MaximaleZeichengroesse = prueferg.AbsolutesMaximum,
                SpanneDesAuslegungsbereiches = prueferg.DifferenzRelMaximumMinimum,
                SpanneDesToleranzbereiches = prueferg.DifferenzAbsMaximumMinimum
            };
            var oGrenze = new WertMitLinie
            {
                AbstandAufSkala = prueferg.DifferenzObereGrenzeMinimum,
                IstHochgesetzt = true
            };
            oGrenze.ConcatTextAndValue(Resources.RS_MaxEingangsstrom, prueferg.ObereGrenze);
            balken.GrenzWerteListe.Add(oGrenze);

            //Idcmpp
            var oPruefung = new WertMitLinie
            {
                AbstandAufSkala = prueferg.DifferenzOberePruefungMinimum
            };
            oPruefung.ConcatTextAndValue(Resources.RS_StromBeiSTC, prueferg.OberePruefung.Round(1));
            balken.WerteListe.Add(oPruefung);

            //paint bar and set  image
            pbIdcMax.Image = balken.PaintBar();
        }

        protected override void Dispose(bool disposing)
        {
            // components holds only the tooltip; the bar images set on the picture boxes are
            // disposed here as well.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            if (disposing)
            {
                // These null checks matter when the tracker is free, because then no bar was
                // painted. The images are released before base.Dispose, while the picture boxes
                // still exist.
                if (pbUMppMinMax.Image != null) pbUMppMinMax.Image.Dispose();
                if (pbUQmax.Image != null) pbUQmax.Image.Dispose();
                if (pbIdcMax.Image != null) pbIdcMax.Image.Dispose();
                if (pbLeistung.Image != null) pbLeistung.Image.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// This creates the controls and places them in tableLayoutPanel1 cells given as column and
        /// row: the bars go in column 2 at rows 0, 4, 7 and 9, and their captions go in column 1.
        /// Layout and size come from the resource file. SuspendLayout and BeginInit hold back
        /// layout until all properties are set.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            var resources = new ComponentResourceManager(typeof(PruefungMPP));
            this.toolTip = new ToolTip(this.components);
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.pbUQmax = new PictureBox();
            this.pbLeistung = new PictureBox();
            this.lIn = new Label();
            this.pbIdcMax = new PictureBox();
            this.pbUMppMinMax = new PictureBox();
            this.lUn2 = new Label();
            this.lFrei = new Label();
            this.lUx2 = new Label();
            this.lU0 = new Label();
            this.lU02 = new Label();
            this.lLeistung = new Label();
            this.tableLayoutPanel1.SuspendLayout();
            ((ISupportInitialize)(this.pbUQmax)).BeginInit();
            ((ISupportInitialize)(this.pbLeistung)).BeginInit();
            ((ISupportInitialize)(this.pbIdcMax)).BeginInit();
            ((ISupportInitialize)(this.pbUMppMinMax)).BeginInit();
            this.SuspendLayout();
            // 
            // toolTip
            // 
            this.toolTip.AutomaticDelay = 300;
            this.toolTip.AutoPopDelay = 20000;
            this.toolTip.InitialDelay = 300;
            this.toolTip.ReshowDelay = 0;
            this.toolTip.ToolTipTitle = "Info";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.pbUQmax, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.pbLeistung, 2, 9);
            this.tableLayoutPanel1.Controls.Add(this.lIn, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.pbIdcMax, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.pbUMppMinMax, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.lUn2, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.lFrei, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.lUx2, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.lU0, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.lU02, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.lLeistung, 1, 9);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // pbUQmax
            // 
            resources.ApplyResources(this.pbUQmax, "pbUQmax");
            this.pbUQmax.Name = "pbUQmax";
            this.pbUQmax.TabStop = false;
            // 
            // pbLeistung
            // 
            resources.ApplyResources(this.pbLeistung, "pbLeistung");
            this.pbLeistung.Name = "pbLeistung";
            this.pbLeistung.TabStop = false;
            // 
            // lIn
            // 
            resources.ApplyResources(this.lIn, "lIn");
            this.lIn.Name = "lIn";
            // 
            // pbIdcMax
            // 
            resources.ApplyResources(this.pbIdcMax, "pbIdcMax");
            this.pbIdcMax.Name = "pbIdcMax";
            this.pbIdcMax.TabStop = false;
            // 
            // pbUMppMinMax
            // 
            resources.ApplyResources(this.pbUMppMinMax, "pbUMppMinMax");
            this.pbUMppMinMax.Name = "pbUMppMinMax";
            this.pbUMppMinMax.TabStop = false;
            // 
            // lUn2
            // 
            resources.ApplyResources(this.lUn2, "lUn2");
            this.lUn2.ForeColor = SystemColors.ControlDarkDark;
            this.lUn2.Name = "lUn2";
            // 
            // lFrei
            // 
            resources.ApplyResources(this.lFrei, "lFrei");
            this.lFrei.Name = "lFrei";
            // 
            // lUx2
            // 
            resources.ApplyResources(this.lUx2, "lUx2");
            this.lUx2.ForeColor = SystemColors.ControlDarkDark;
            this.lUx2.Name = "lUx2";
            // 
            // lU0
            // 
            resources.ApplyResources(this.lU0, "lU0");
            this.lU0.Name = "lU0";
            // 
            // lU02
            // 
            resources.ApplyResources(this.lU02, "lU02");
            this.lU02.ForeColor = SystemColors.ControlDarkDark;
            this.lU02.Name = "lU02";
            // 
            // lLeistung
            // 
            resources.ApplyResources(this.lLeistung, "lLeistung");
            this.lLeistung.Name = "lLeistung";
            // 
            // PruefungMPP
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PruefungMPP";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((ISupportInitialize)(this.pbUQmax)).EndInit();
            ((ISupportInitialize)(this.pbLeistung)).EndInit();
            ((ISupportInitialize)(this.pbIdcMax)).EndInit();
            ((ISupportInitialize)(this.pbUMppMinMax)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
