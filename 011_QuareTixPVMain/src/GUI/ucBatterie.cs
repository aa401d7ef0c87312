/*
 * Shows and edits the battery and battery inverter of one cluster in a shared
 * ClusterkonfigurationModel as a WinForms user control. Load stores the cluster key, picks how
 * many batteries go in series, fills the count labels and draws two bar charts. The inverter and
 * battery buttons open a database selection view and may swap the cluster's parameter object, then
 * run the same refresh chain, raise Elements_changed and send collected errors. The two link
 * labels open modal dialogs on the same model and cluster key. The isLoading flag blocks chart
 * drawing until the constructor has finished.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Main.DB;



namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Ueber das UserControl auf den FormClusterkonfiguration kann die 
    /// Batterie ausgewählt, Parameter für Strängedefiniert (min. Ge, opt. Anz.)  
    /// wird die Ladereglung definiert.
    /// </summary>
    public class ucBatterie : UserControl
    {
        /// <summary>
        /// Key into theClusterkonfigurationModel.Clusters; it stays 0 until Load is called, so the
        /// constructor reads the cluster at key 0.
        /// </summary>
        private int selectedClusterId;
        /// <summary>
        /// True while the constructor runs. Updateuiparameter returns early while it is set, so
        /// panel Resize events raised during InitializeComponent draw no charts before the model is
        /// assigned.
        /// </summary>
        private bool isLoading = true;

        /// <summary>
        /// Backing delegate for Elements_changed; FireChangedEvent invokes it.
        /// </summary>
        private EventHandler m_BatterieChanged;

        /// <summary>
        /// Shared with the caller and the dialogs opened here. This control writes AnzahlBattReihe
        /// and the battery and inverter parameter objects straight into it.
        /// </summary>
        private ClusterkonfigurationModel theClusterkonfigurationModel;

        private IContainer components = null;
        private Label label_Batterie_Anzahl_in_Reihe;
        private Label label_Batterie_Inhalt;
        private Panel panel_Batterie_Kapazitaet;
        private Panel panel_BattSpeicher_Spannung;
        private Button button_Batterie;
        private LinkLabel linkLabel_Laderegelung;
        private LinkLabel linkLabel_Batterieschonbetrieb;
        private Button button_Battwechselrichter;
        private Label label_Batterie_Anzahl_in_Reihe_Inhalt;
        private Label label_Batterie_Anzahl_in_Strang_Inhalt;
        private Label label_Batterie_Anzahl_in_Strang;
        private PictureBox batterieInfo_meldung_pictureBoxDatei;
        private PictureBox batterewechselrichter_meldung_pictureBoxDatei;
        private Label label_Batterie;
        private Label label_BattInvSpeicher;
        private Label label_BattInvSpeicher_Inhalt;
        private TableLayoutPanel tableLayoutPanel1;
        private Panel panel_BattInvSpeicher;
        private Panel panel_Batterie;
        private PictureBox pictureBox_Batterie_Kapazitaet;
        private PictureBox pictureBox_BattSpeicher_Spannung;

        /// <summary>
        /// Initializes a new instance of the <see cref="ucBatterie"/> class.
        /// </summary>
        /// <param name="Data">The cluster configuration.</param>
        public ucBatterie(ClusterkonfigurationModel Data)
        {
            // Controls must exist before their images are set. The model must be assigned before
            // DisplayBatterieInfoPanel1, which reads it.
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            button_Battwechselrichter.Image = Images.SI5048_16;
            button_Batterie.Image = Images.batterie;
            theClusterkonfigurationModel = Data;
            DisplayBatterieInfoPanel1();
            // From here on, Updateuiparameter redraws the labels and charts.
            isLoading = false;
        }

        /// <summary>
        /// Parameters of the battery inverter of the selected cluster.
        /// </summary>
        private BatterieInvDb2Calc Battwechselrichter
        {
            // Read again on every access, so it reflects a Parameter object that a selection click
            // has replaced.
            get { return AktuellerCluster.BattWechselrichter.Parameter; }
        }

        /// <summary>
        /// The selected cluster.
        /// </summary>
        private ClusterModel AktuellerCluster
        {
            get { return theClusterkonfigurationModel.Clusters[selectedClusterId]; }
        }

        /// <summary>
        /// Elements_changed
        /// </summary>
        /// <value>The elements_changed.</value>
        public event EventHandler Elements_changed
        {
            add { m_BatterieChanged += value; }
            remove { m_BatterieChanged -= value; }
        }

        /// <summary>
        /// Batterie PictureBox_Click
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        void Batterie_PictureBox_Click(object sender, EventArgs e)
        {
            List<Guid> ids = new List<Guid>();
            // Only the ID of the cluster's current battery is handed to the loader.
            ids.Add(theClusterkonfigurationModel.Clusters[selectedClusterId].Batterie.BatterieDBParameter.ID);

            bool uomChanged = false;
            PVDBViewLoader load = new PVDBViewLoader();
            // The battery filter is built from the selected cluster. The inverter handler below
            // calls GetFilter(true) without a cluster.
            List<BatterieDb2Calc> modifiedList = load.LoadBatterieView(false, ids, ref uomChanged, new ClusterController().GetBatterieFilter(true, theClusterkonfigurationModel.Clusters[selectedClusterId]));
            
            // Only when the loader sets the flag is the parameter replaced, by the first returned
            // entry, and the previous object's Units list is carried over to it. First() throws if
            // the returned list is empty.
            if (uomChanged)
            {
                List<TupelViewModel<string, string>> units = theClusterkonfigurationModel.Clusters[selectedClusterId].Batterie.BatterieDBParameter.Units;
                theClusterkonfigurationModel.Clusters[selectedClusterId].Batterie.BatterieDBParameter =
                    modifiedList.First();
                    theClusterkonfigurationModel.Clusters[selectedClusterId].Batterie.BatterieDBParameter.Units = units;
            }

            // Order matters: the series count must be recomputed before Updateuiparameter prints
            // it. Listeners are notified only after the labels and charts show the new state.
            Reloadbatteriestrangparameter();
            Updateuiparameter();
            DisplayBatterieInfoPanel1();
            FireChangedEvent();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        private void Battwechselrichter_PictureBox_Click(object sender, EventArgs e)
        {
            List<Guid> ids = new List<Guid>();
            ids.Add(Battwechselrichter.ID);

            bool uomChanged = false;
            PVDBViewLoader load = new PVDBViewLoader();
            List<BatterieInvDb2Calc> modifiedList
                = load.LoadInvBatterieView(false, ids, ref uomChanged, new ClusterController().GetFilter(true));

            // Same replacement rule as for the battery: first returned entry, old Units kept.
            if (uomChanged)
            {
                List<TupelViewModel<string, string>> units = theClusterkonfigurationModel.Clusters[selectedClusterId].BattWechselrichter.Parameter.Units;
                theClusterkonfigurationModel.Clusters[selectedClusterId].BattWechselrichter.Parameter =
                    modifiedList.First();
                theClusterkonfigurationModel.Clusters[selectedClusterId].BattWechselrichter.Parameter.Units = units;
            }
            Reloadbatteriestrangparameter();
            Updateuiparameter();
            DisplayBatterieInfoPanel1();
            FireChangedEvent();
            ErrorController.Instance.CollectErrorsAndSend();
        }
        /// <summary>
        /// FireChangedEvent
        /// </summary>
        private void FireChangedEvent()
        {
            // Skips the call when nothing has subscribed to Elements_changed.
            if (m_BatterieChanged != null)
                m_BatterieChanged(this, new EventArgs());
        }


        /// <summary>
        /// BatterieControlAnpassungen_LinkClicked
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="LinkLabelLinkClickedEventArgs"/> instance containing the event data.</param>
        void BatterieControlAnpassungen_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The dialog gets the whole model and the cluster key and can change the model itself.
            // Afterwards only errors are sent; labels are not refreshed and Elements_changed is
            // not raised.
            FormLaderegelung frmLaderegelung = new FormLaderegelung(theClusterkonfigurationModel, selectedClusterId);
            frmLaderegelung.ShowDialog();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// BatterieControlAnpassungsnmethode_LinkClicked
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="LinkLabelLinkClickedEventArgs"/> instance containing the event data.</param>
        void BatterieControlAnpassungsnmethode_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Same pattern as the charge control dialog: modal, no UI refresh, no change event.
            FormBatterieschonbetrieb frmBatterieschonbetrieb = new FormBatterieschonbetrieb(theClusterkonfigurationModel, selectedClusterId);
            frmBatterieschonbetrieb.ShowDialog();

            ErrorController.Instance.CollectErrorsAndSend();
        }




        private void batterewechselrichter_meldung_pictureBoxDatei_Click(object sender, EventArgs e)
        {
            // Opens the info view for the current inverter parameter. Nothing is refreshed
            // afterwards.
            PVDBViewLoader loader = new PVDBViewLoader();
            loader.LoadBatterieInvEditViewInfo(theClusterkonfigurationModel.Clusters[selectedClusterId].BattWechselrichter.Parameter);
        }

        private void batterieInfo_meldung_pictureBoxDatei_Click(object sender, EventArgs e)
        {
            // Opens the info view for the current battery parameter. Nothing is refreshed
            // afterwards.
            PVDBViewLoader loader = new PVDBViewLoader();
            loader.LoadBatterieEditViewInfo(theClusterkonfigurationModel.Clusters[selectedClusterId].Batterie.BatterieDBParameter);
        }

        #region methode
        /// <summary>
        /// DisplayUcBatterieInfoPanel1
        /// </summary>
        private void DisplayBatterieInfoPanel1()
        {
            // Needs no isLoading guard, which is why the constructor can call it.
            label_BattInvSpeicher_Inhalt.Text = Battwechselrichter.Name;
            label_Batterie_Inhalt.Text = theClusterkonfigurationModel.Clusters[selectedClusterId].Batterie.BatterieDBParameter.Name;
        }

        /// <summary>
        /// Update uiparameter
        /// </summary>
        private void Updateuiparameter()
        {
            // Blocks drawing while the constructor runs; see isLoading.
            if (isLoading == true)
                return;

            if (AktuellerCluster != null)
            {
                // AnzahlBattReihe has just been set by Reloadbatteriestrangparameter in every
                // caller that changes the selection. AnzahlBattStraenge is shown exactly as the
                // model holds it.
                label_Batterie_Anzahl_in_Reihe_Inhalt.Text = theClusterkonfigurationModel.Clusters[selectedClusterId].AnzahlBattReihe.ToString();
                label_Batterie_Anzahl_in_Strang_Inhalt.Text = theClusterkonfigurationModel.Clusters[selectedClusterId].AnzahlBattStraenge.ToString();

                DisplayBattKapazitaet();
                DisplayBattSpeicherspannung();
            }
        }


        /// <summary>
        /// DisplayBattKapazitaet
        /// </summary>
        private void DisplayBattKapazitaet()
        {
            //graphic
            double maxvalue = theClusterkonfigurationModel.Clusters[selectedClusterId].GetClusterleistung * 2;

            // maxvalue, twice the cluster power, becomes the start of the design band below.
            string technischeDatenText = Properties.Resources.RS_Batterieleerspannung + theClusterkonfigurationModel.Clusters[selectedClusterId].BattKapAh + Properties.Resources.RS_Ah;

            // The scale and both bands span 0 to 1.2 times the capacity. For BattKapKWh = 10, the
            // bar runs to 12 and the marker sits at 10.
            BalkenPainter balkenpainter = new BalkenPainter(pictureBox_Batterie_Kapazitaet.Width, pictureBox_Batterie_Kapazitaet.Height)
          {
             WithHeader = true,
             TitelGrafik = QuareTix.PV.Main.Properties.Resources.RS_Batterieenergie
              + technischeDatenText,
             MinimaleZeichengroesse = 0.00,
             MaximaleZeichengroesse = theClusterkonfigurationModel.Clusters[selectedClusterId].BattKapKWh*1.2,
             MinimalerWert = 0.00,
             StartwertAuslegung = maxvalue,
             SpanneDesAuslegungsbereiches = theClusterkonfigurationModel.Clusters[selectedClusterId].BattKapKWh*1.2,
             SpanneDerWerte = theClusterkonfigurationModel.Clusters[selectedClusterId].BattKapKWh*1.2,
             StartwertToleranz = 0,
             SpanneDesToleranzbereiches = theClusterkonfigurationModel.Clusters[selectedClusterId].BattKapKWh*1.2
          };

            // Marker line at the battery energy BattKapKWh, labelled with that value plus the Ah
            // text.
            WertMitLinie wertmitlinie = new WertMitLinie()
            {
                AbstandAufSkala = theClusterkonfigurationModel.Clusters[selectedClusterId].BattKapKWh,
                Text = theClusterkonfigurationModel.Clusters[selectedClusterId].BattKapKWh + Properties.Resources.RS_kWh_Bedingung + technischeDatenText
            };
            balkenpainter.WerteListe.Add(wertmitlinie);

            //image
            pictureBox_Batterie_Kapazitaet.Image = balkenpainter.PaintBar();
        }

        /// <summary>
        /// DisplayBattSpeicherspannung
        /// </summary>
        private void DisplayBattSpeicherspannung()
        {
            //graphik
            BalkenPainter balkenpainter = new BalkenPainter(pictureBox_BattSpeicher_Spannung.Width, pictureBox_BattSpeicher_Spannung.Height)
          {
              WithHeader = true,
              TitelGrafik = Properties.Resources.RS_Batteriespannung,
              MinimaleZeichengroesse = 0.00,
              MaximaleZeichengroesse = Battwechselrichter.Batt_MaxInputVoltage * 1.2,
              MinimalerWert = 0.00,

              StartwertAuslegung = Battwechselrichter.Batt_MinInputVoltage,
              SpanneDesAuslegungsbereiches = Battwechselrichter.Batt_MaxInputVoltage - Battwechselrichter.Batt_MinInputVoltage,

              SpanneDerWerte = Battwechselrichter.Batt_MaxInputVoltage * 1.2,
              StartwertToleranz = Battwechselrichter.Batt_MinInputVoltage,
              SpanneDesToleranzbereiches = Battwechselrichter.Batt_MaxInputVoltage - Battwechselrichter.Batt_MinInputVoltage
          };

            // Marker at the cluster's actual total battery voltage UBattGesamtIst.
            WertMitLinie wertmitlinie = new WertMitLinie()
            {
                AbstandAufSkala = theClusterkonfigurationModel.Clusters[selectedClusterId].UBattGesamtIst,
                Text = theClusterkonfigurationModel.Clusters[selectedClusterId].UBattGesamtIst.ToString()
            };
            balkenpainter.WerteListe.Add(wertmitlinie);

            //graphic
            pictureBox_BattSpeicher_Spannung.Image = balkenpainter.PaintBar();
        }
        #endregion methode

        #region ucBatterie Functions

        /// <summary>
        /// LoadBatterie
        /// </summary>
        public void Load(int SelectedCluster)
        {
            // Must run before any click handler acts on another cluster, since they all index with
            // this key.
            selectedClusterId = SelectedCluster;
            // Series count first, then labels and charts that depend on it, then the names.
            Reloadbatteriestrangparameter();

            Updateuiparameter();
            DisplayBatterieInfoPanel1();
        }

        /// <summary>
        /// ReloadBatteriestrangParameter
        /// </summary>
        private void Reloadbatteriestrangparameter()
        {
            // Chooses the series count as the divisor i of AnzahlBatt whose voltage i ×
            // RatedVoltage is closest to the inverter's rated input voltage.
            double batterienennspg = theClusterkonfigurationModel.Clusters[selectedClusterId].Batterie.RatedVoltage;
            double minGesamtspannung = Battwechselrichter.Batt_RatedInputVoltage;
            // Provisional value; always overwritten at the end of the method.
            theClusterkonfigurationModel.Clusters[selectedClusterId].AnzahlBattReihe = 1;
            Dictionary<int, double> AnzgefundeneVerschaltungen = new Dictionary<int, double>();
            // Only divisors are kept, so the batteries split evenly into strings. With AnzahlBatt
            // below 1 the dictionary stays empty and First() throws InvalidOperationException.
            for (int i = 1; i <= theClusterkonfigurationModel.Clusters[selectedClusterId].AnzahlBatt.Value; i++)
            {
                if (theClusterkonfigurationModel.Clusters[selectedClusterId].AnzahlBatt.Value % i == 0)
                {
                    AnzgefundeneVerschaltungen.Add(i, Math.Abs((i * batterienennspg) - minGesamtspannung));
                }
            }
            // Starts from i = 1, the first entry added.
            var autoselectTupel = AnzgefundeneVerschaltungen.First();

            // The Where lambda reads autoselectTupel, which the loop updates, so each entry is
            // compared with the best found so far. Strict < keeps the smaller i on a tie. Example:
            // 8 batteries at 12 V, inverter rated 48 V; distances for 1, 2, 4, 8 are 36, 24, 0,
            // 48, so 4 go in series.
            foreach (var Verschaltung in AnzgefundeneVerschaltungen.Where(
                Verschaltung => Verschaltung.Value < autoselectTupel.Value))
            {
                autoselectTupel = Verschaltung;
            }
            theClusterkonfigurationModel.Clusters[selectedClusterId].AnzahlBattReihe = autoselectTupel.Key;
        }



        #region Losecontrolfocus

        /// <summary>
        /// Despite its name, this is wired to panel_Batterie_Kapazitaet.Resize and redraws the
        /// charts at the new size.
        /// </summary>
        private void label_batt_weniger_anzahl_in_Reihe_Click(object sender, EventArgs e)
        {
            Updateuiparameter();
        }

        /// <summary>
        /// Wired to panel_BattSpeicher_Spannung.Resize; redraws the charts at the new size.
        /// </summary>
        private void label_batt_mehr_anzahl_in_Reihe_Click(object sender, EventArgs e)
        {
            Updateuiparameter();
        }
        #endregion Losecontrolfocus

        #endregion ucBatterie Functions

        protected override void Dispose(bool disposing)
        {
            // Only components held in the designer container are disposed here; the child controls
            // are disposed by base.Dispose.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: texts and positions come from the resource file, the controls go into
        /// tableLayoutPanel1 by column and row, and the click, link and resize handlers are wired
        /// here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucBatterie));
            this.label_BattInvSpeicher_Inhalt = new System.Windows.Forms.Label();
            this.label_Batterie = new System.Windows.Forms.Label();
            this.label_BattInvSpeicher = new System.Windows.Forms.Label();
            this.batterieInfo_meldung_pictureBoxDatei = new System.Windows.Forms.PictureBox();
            this.batterewechselrichter_meldung_pictureBoxDatei = new System.Windows.Forms.PictureBox();
            this.label_Batterie_Anzahl_in_Strang_Inhalt = new System.Windows.Forms.Label();
            this.label_Batterie_Anzahl_in_Strang = new System.Windows.Forms.Label();
            this.label_Batterie_Anzahl_in_Reihe_Inhalt = new System.Windows.Forms.Label();
            this.linkLabel_Batterieschonbetrieb = new System.Windows.Forms.LinkLabel();
            this.button_Battwechselrichter = new System.Windows.Forms.Button();
            this.linkLabel_Laderegelung = new System.Windows.Forms.LinkLabel();
            this.button_Batterie = new System.Windows.Forms.Button();
            this.label_Batterie_Inhalt = new System.Windows.Forms.Label();
            this.label_Batterie_Anzahl_in_Reihe = new System.Windows.Forms.Label();
            this.panel_BattSpeicher_Spannung = new System.Windows.Forms.Panel();
            this.pictureBox_BattSpeicher_Spannung = new System.Windows.Forms.PictureBox();
            this.panel_Batterie_Kapazitaet = new System.Windows.Forms.Panel();
            this.pictureBox_Batterie_Kapazitaet = new System.Windows.Forms.PictureBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.panel_BattInvSpeicher = new System.Windows.Forms.Panel();
            this.panel_Batterie = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.batterieInfo_meldung_pictureBoxDatei)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.batterewechselrichter_meldung_pictureBoxDatei)).BeginInit();
            this.panel_BattSpeicher_Spannung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_BattSpeicher_Spannung)).BeginInit();
            this.panel_Batterie_Kapazitaet.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Batterie_Kapazitaet)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            this.panel_BattInvSpeicher.SuspendLayout();
            this.panel_Batterie.SuspendLayout();
            this.SuspendLayout();
            // 
            // label_BattInvSpeicher_Inhalt
            // 
            this.label_BattInvSpeicher_Inhalt.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(this.label_BattInvSpeicher_Inhalt, "label_BattInvSpeicher_Inhalt");
            this.label_BattInvSpeicher_Inhalt.Name = "label_BattInvSpeicher_Inhalt";
            // 
            // label_Batterie
            // 
            resources.ApplyResources(this.label_Batterie, "label_Batterie");
            this.label_Batterie.Name = "label_Batterie";
            // 
            // label_BattInvSpeicher
            // 
            resources.ApplyResources(this.label_BattInvSpeicher, "label_BattInvSpeicher");
            this.label_BattInvSpeicher.Name = "label_BattInvSpeicher";
            // 
            // batterieInfo_meldung_pictureBoxDatei
            // 
            this.batterieInfo_meldung_pictureBoxDatei.Cursor = System.Windows.Forms.Cursors.Hand;
            this.batterieInfo_meldung_pictureBoxDatei.Image = Images.meldungen_info;
            resources.ApplyResources(this.batterieInfo_meldung_pictureBoxDatei, "batterieInfo_meldung_pictureBoxDatei");
            this.batterieInfo_meldung_pictureBoxDatei.Name = "batterieInfo_meldung_pictureBoxDatei";
            this.batterieInfo_meldung_pictureBoxDatei.TabStop = false;
            this.batterieInfo_meldung_pictureBoxDatei.Click += new System.EventHandler(this.batterieInfo_meldung_pictureBoxDatei_Click);
            // 
            // batterewechselrichter_meldung_pictureBoxDatei
            // 
            this.batterewechselrichter_meldung_pictureBoxDatei.Cursor = System.Windows.Forms.Cursors.Hand;
            this.batterewechselrichter_meldung_pictureBoxDatei.Image = Images.meldungen_info;
            resources.ApplyResources(this.batterewechselrichter_meldung_pictureBoxDatei, "batterewechselrichter_meldung_pictureBoxDatei");
            this.batterewechselrichter_meldung_pictureBoxDatei.Name = "batterewechselrichter_meldung_pictureBoxDatei";
            this.batterewechselrichter_meldung_pictureBoxDatei.TabStop = false;
            this.batterewechselrichter_meldung_pictureBoxDatei.Click += new System.EventHandler(this.batterewechselrichter_meldung_pictureBoxDatei_Click);
            // 
            // label_Batterie_Anzahl_in_Strang_Inhalt
            // 
            resources.ApplyResources(this.label_Batterie_Anzahl_in_Strang_Inhalt, "label_Batterie_Anzahl_in_Strang_Inhalt");
            this.label_Batterie_Anzahl_in_Strang_Inhalt.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.label_Batterie_Anzahl_in_Strang_Inhalt.Name = "label_Batterie_Anzahl_in_Strang_Inhalt";
            // 
            // label_Batterie_Anzahl_in_Strang
            // 
            resources.ApplyResources(this.label_Batterie_Anzahl_in_Strang, "label_Batterie_Anzahl_in_Strang");
            this.label_Batterie_Anzahl_in_Strang.Name = "label_Batterie_Anzahl_in_Strang";
            // 
            // label_Batterie_Anzahl_in_Reihe_Inhalt
            // 
            resources.ApplyResources(this.label_Batterie_Anzahl_in_Reihe_Inhalt, "label_Batterie_Anzahl_in_Reihe_Inhalt");
            this.label_Batterie_Anzahl_in_Reihe_Inhalt.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.label_Batterie_Anzahl_in_Reihe_Inhalt.Name = "label_Batterie_Anzahl_in_Reihe_Inhalt";
            // 
            // linkLabel_Batterieschonbetrieb
            // 
            resources.ApplyResources(this.linkLabel_Batterieschonbetrieb, "linkLabel_Batterieschonbetrieb");
            this.linkLabel_Batterieschonbetrieb.Name = "linkLabel_Batterieschonbetrieb";
            this.linkLabel_Batterieschonbetrieb.TabStop = true;
            this.linkLabel_Batterieschonbetrieb.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.BatterieControlAnpassungsnmethode_LinkClicked);
            // 
            // button_Battwechselrichter
            // 
            this.button_Battwechselrichter.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.button_Battwechselrichter, "button_Battwechselrichter");
            this.button_Battwechselrichter.Name = "button_Battwechselrichter";
            this.button_Battwechselrichter.UseVisualStyleBackColor = true;
            this.button_Battwechselrichter.Click += new System.EventHandler(this.Battwechselrichter_PictureBox_Click);
            // 
            // linkLabel_Laderegelung
            // 
            resources.ApplyResources(this.linkLabel_Laderegelung, "linkLabel_Laderegelung");
            this.linkLabel_Laderegelung.Name = "linkLabel_Laderegelung";
            this.linkLabel_Laderegelung.TabStop = true;
            this.linkLabel_Laderegelung.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.BatterieControlAnpassungen_LinkClicked);
            // 
            // button_Batterie
            // 
            this.button_Batterie.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.button_Batterie, "button_Batterie");
            this.button_Batterie.Name = "button_Batterie";
            this.button_Batterie.UseVisualStyleBackColor = true;
            this.button_Batterie.Click += new System.EventHandler(this.Batterie_PictureBox_Click);
            // 
            // label_Batterie_Inhalt
            // 
            this.label_Batterie_Inhalt.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            resources.ApplyResources(this.label_Batterie_Inhalt, "label_Batterie_Inhalt");
            this.label_Batterie_Inhalt.Name = "label_Batterie_Inhalt";
            // 
            // label_Batterie_Anzahl_in_Reihe
            // 
            resources.ApplyResources(this.label_Batterie_Anzahl_in_Reihe, "label_Batterie_Anzahl_in_Reihe");
            this.label_Batterie_Anzahl_in_Reihe.Name = "label_Batterie_Anzahl_in_Reihe";
            // 
            // panel_BattSpeicher_Spannung
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.panel_BattSpeicher_Spannung, 3);
            this.panel_BattSpeicher_Spannung.Controls.Add(this.pictureBox_BattSpeicher_Spannung);
            resources.ApplyResources(this.panel_BattSpeicher_Spannung, "panel_BattSpeicher_Spannung");
            this.panel_BattSpeicher_Spannung.Name = "panel_BattSpeicher_Spannung";
            this.panel_BattSpeicher_Spannung.Resize += new System.EventHandler(this.label_batt_mehr_anzahl_in_Reihe_Click);
            // 
            // pictureBox_BattSpeicher_Spannung
            // 
            resources.ApplyResources(this.pictureBox_BattSpeicher_Spannung, "pictureBox_BattSpeicher_Spannung");
            this.pictureBox_BattSpeicher_Spannung.Name = "pictureBox_BattSpeicher_Spannung";
            this.pictureBox_BattSpeicher_Spannung.TabStop = false;
            // 
            // panel_Batterie_Kapazitaet
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.panel_Batterie_Kapazitaet, 3);
            this.panel_Batterie_Kapazitaet.Controls.Add(this.pictureBox_Batterie_Kapazitaet);
            resources.ApplyResources(this.panel_Batterie_Kapazitaet, "panel_Batterie_Kapazitaet");
            this.panel_Batterie_Kapazitaet.Name = "panel_Batterie_Kapazitaet";
            this.panel_Batterie_Kapazitaet.Resize += new System.EventHandler(this.label_batt_weniger_anzahl_in_Reihe_Click);
            // 
            // pictureBox_Batterie_Kapazitaet
            // 
            resources.ApplyResources(this.pictureBox_Batterie_Kapazitaet, "pictureBox_Batterie_Kapazitaet");
            this.pictureBox_Batterie_Kapazitaet.Name = "pictureBox_Batterie_Kapazitaet";
            this.pictureBox_Batterie_Kapazitaet.TabStop = false;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.label_BattInvSpeicher, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.label_Batterie, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.panel_Batterie_Kapazitaet, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.panel_BattSpeicher_Spannung, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.linkLabel_Laderegelung, 4, 8);
            this.tableLayoutPanel1.Controls.Add(this.linkLabel_Batterieschonbetrieb, 4, 7);
            this.tableLayoutPanel1.Controls.Add(this.label_Batterie_Anzahl_in_Strang_Inhalt, 2, 8);
            this.tableLayoutPanel1.Controls.Add(this.button_Battwechselrichter, 4, 1);
            this.tableLayoutPanel1.Controls.Add(this.label_Batterie_Anzahl_in_Reihe_Inhalt, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.label_Batterie_Anzahl_in_Strang, 1, 8);
            this.tableLayoutPanel1.Controls.Add(this.button_Batterie, 4, 2);
            this.tableLayoutPanel1.Controls.Add(this.label_Batterie_Anzahl_in_Reihe, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.panel_BattInvSpeicher, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.panel_Batterie, 2, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // panel_BattInvSpeicher
            // 
            this.panel_BattInvSpeicher.Controls.Add(this.batterewechselrichter_meldung_pictureBoxDatei);
            this.panel_BattInvSpeicher.Controls.Add(this.label_BattInvSpeicher_Inhalt);
            resources.ApplyResources(this.panel_BattInvSpeicher, "panel_BattInvSpeicher");
            this.panel_BattInvSpeicher.Name = "panel_BattInvSpeicher";
            // 
            // panel_Batterie
            // 
            this.panel_Batterie.Controls.Add(this.batterieInfo_meldung_pictureBoxDatei);
            this.panel_Batterie.Controls.Add(this.label_Batterie_Inhalt);
            resources.ApplyResources(this.panel_Batterie, "panel_Batterie");
            this.panel_Batterie.Name = "panel_Batterie";
            // 
            // ucBatterie
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ucBatterie";
            ((System.ComponentModel.ISupportInitialize)(this.batterieInfo_meldung_pictureBoxDatei)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.batterewechselrichter_meldung_pictureBoxDatei)).EndInit();
            this.panel_BattSpeicher_Spannung.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_BattSpeicher_Spannung)).EndInit();
            this.panel_Batterie_Kapazitaet.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox_Batterie_Kapazitaet)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.panel_BattInvSpeicher.ResumeLayout(false);
            this.panel_Batterie.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
