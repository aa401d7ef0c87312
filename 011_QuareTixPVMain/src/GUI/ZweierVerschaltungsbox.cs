/*
 * A user control that shows one module field wired to two inverter groups: the left group box
 * holds aTeilWR, and two stacked right-hand group boxes hold aTeilVS and aTeilVS1. The constructor
 * builds the designer layout, applies the shared colours and places the inherited sub-controls
 * inside the boxes. Load fills the count labels from WRObj1 and WRObj2, wires the click handlers
 * and loads the sub-controls. Adapt then enlarges the boxes, the control height and the label
 * positions when either list has more than two MPP entries.
 */
#region Using Directives

using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win.Misc;
using System.ComponentModel;

using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;

#endregion Using Directives


namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Verschaltungsbox mit zwei Wechselrichtergruppen an einem Modulfeld.
    /// </summary>
    public class ZweierVerschaltungsbox : AbstractVerschaltungsbox
    {
        #region Constants

        /// <summary>
        /// Shared border style that InitializeComponent assigns to all three group boxes.
        /// </summary>
        private const GroupBoxBorderStyle GruppenRahmenStil = (GroupBoxBorderStyle)13;

        #endregion Constants


        #region Instance Fields

        private IContainer components;
        private Panel panel1;
        private Label lblWRAnzahl;
        private UltraGroupBox ultraGroupBox3;
        private PictureBox lblWRAnzahlInfo;
        private UltraGroupBox ultraGroupBox2;
        private Label lblWRAnzahl1;
        private PictureBox lblModulAnzahlInfo;
        private UltraGroupBox ultraGroupBox1;
        private Label lblModulAnzahl;
        private PictureBox pictureBox3;

        #endregion Instance Fields


        #region Instance Constructor/Destructor

        /// <summary>
        /// Initializes a new instance of the ZweierVerschaltungsbox class.
        /// </summary>
        public ZweierVerschaltungsbox()
        {
            //
            // Required designer variable.
            //
            components = null;

            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Runs after InitializeComponent because the controls must already exist; the colour
            // assignments below are made after this call.
            GuiConfig.Instance.ConfigureControls(this);

            //Rahmen im BIPV-Modus in anderer Farbe
            ultraGroupBox3.ContentAreaAppearance.BorderColor = ColorsPV.Instance.BorderColor;

            //Schriftfarbe
            lblWRAnzahl.ForeColor = ColorsPV.Instance.BordersMainMenuFonts;
            lblWRAnzahl1.ForeColor = ColorsPV.Instance.BordersMainMenuFonts;
            lblModulAnzahl.ForeColor = ColorsPV.Instance.BordersMainMenuFonts;

            //Rahmen im BIPV-Modus in anderer Farbe
            ultraGroupBox2.ContentAreaAppearance.BorderColor = ColorsPV.Instance.BorderColor;
            ultraGroupBox1.ContentAreaAppearance.BorderColor = ColorsPV.Instance.BorderColor;

            //benutzerdefinierte Steuerelemente hinzufügen
            ultraGroupBox2.Controls.Add(aTeilVS);
            // Each sub-control sits 3 pixels in from its box's top-left corner.
            aTeilVS.Left = 3;
            aTeilVS.Top = 3;
            // The width leaves a 10-pixel margin, so 348 - 10 = 338.
            aTeilVS.Width = ultraGroupBox2.Width - 10;

            ultraGroupBox3.Controls.Add(aTeilWR);
            aTeilWR.Top = 3;
            aTeilWR.Left = 3;
            // A fixed size of 200 x 32 fits inside the 212 x 38 box.
            aTeilWR.Width = 200;
            aTeilWR.Height = 32;

            ultraGroupBox1.Controls.Add(aTeilVS1);
            aTeilVS1.Left = 3;
            aTeilVS1.Top = 3;
            aTeilVS1.Width = ultraGroupBox1.Width - 10;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion Instance Constructor/Destructor


        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ZweierVerschaltungsbox));
            this.panel1 = new Panel();
            this.lblModulAnzahl = new Label();
            this.lblWRAnzahl1 = new Label();
            this.lblModulAnzahlInfo = new PictureBox();
            this.ultraGroupBox1 = new UltraGroupBox();
            this.lblWRAnzahlInfo = new PictureBox();
            this.lblWRAnzahl = new Label();
            this.ultraGroupBox3 = new UltraGroupBox();
            this.ultraGroupBox2 = new UltraGroupBox();
            this.pictureBox3 = new PictureBox();
            this.panel1.SuspendLayout();
            ((ISupportInitialize)(this.lblModulAnzahlInfo)).BeginInit();
            ((ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            ((ISupportInitialize)(this.lblWRAnzahlInfo)).BeginInit();
            ((ISupportInitialize)(this.ultraGroupBox3)).BeginInit();
            ((ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            ((ISupportInitialize)(this.pictureBox3)).BeginInit();
            this.SuspendLayout();
            //
            // panel1
            //
            this.panel1.Controls.Add(this.lblModulAnzahl);
            this.panel1.Controls.Add(this.lblWRAnzahl1);
            this.panel1.Controls.Add(this.lblModulAnzahlInfo);
            this.panel1.Controls.Add(this.ultraGroupBox1);
            this.panel1.Controls.Add(this.lblWRAnzahlInfo);
            this.panel1.Controls.Add(this.lblWRAnzahl);
            this.panel1.Controls.Add(this.ultraGroupBox3);
            this.panel1.Controls.Add(this.ultraGroupBox2);
            this.panel1.Controls.Add(this.pictureBox3);
            this.panel1.Dock = DockStyle.Fill;
            this.panel1.Location = new Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new Size(798, 83);
            this.panel1.TabIndex = 16;
            //
            // lblModulAnzahl
            //
            this.lblModulAnzahl.AutoSize = true;
            this.lblModulAnzahl.BackColor = Color.Transparent;
            this.lblModulAnzahl.Location = new Point(240, 46);
            this.lblModulAnzahl.Name = "lblModulAnzahl";
            this.lblModulAnzahl.Size = new Size(18, 13);
            this.lblModulAnzahl.TabIndex = 25;
            this.lblModulAnzahl.Text = "00";
            //
            // lblWRAnzahl1
            //
            this.lblWRAnzahl1.AutoSize = true;
            this.lblWRAnzahl1.Location = new Point(630, 67);
            this.lblWRAnzahl1.Name = "lblWRAnzahl1";
            this.lblWRAnzahl1.Size = new Size(18, 13);
            this.lblWRAnzahl1.TabIndex = 23;
            this.lblWRAnzahl1.Text = "00";
            //
            // lblModulAnzahlInfo
            //
            this.lblModulAnzahlInfo.Cursor = Cursors.Hand;
            this.lblModulAnzahlInfo.Image = Images.meldungen_info;
            this.lblModulAnzahlInfo.Location = new Point(654, 50);
            this.lblModulAnzahlInfo.Name = "lblModulAnzahlInfo";
            this.lblModulAnzahlInfo.Size = new Size(26, 18);
            this.lblModulAnzahlInfo.SizeMode = PictureBoxSizeMode.CenterImage;
            this.lblModulAnzahlInfo.TabIndex = 22;
            this.lblModulAnzahlInfo.TabStop = false;
            this.lblModulAnzahlInfo.Tag = "ModulAnzahlInfo";
            //
            // ultraGroupBox1
            //
            this.ultraGroupBox1.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.ultraGroupBox1.BorderStyle = GruppenRahmenStil;
            this.ultraGroupBox1.Location = new Point(280, 42);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new Size(348, 38);
            this.ultraGroupBox1.TabIndex = 15;
            //
            // lblWRAnzahlInfo
            //
            this.lblWRAnzahlInfo.Cursor = Cursors.Hand;
            this.lblWRAnzahlInfo.Image = Images.meldungen_info;
            this.lblWRAnzahlInfo.Location = new Point(654, 12);
            this.lblWRAnzahlInfo.Name = "lblWRAnzahlInfo";
            this.lblWRAnzahlInfo.Size = new Size(26, 18);
            this.lblWRAnzahlInfo.SizeMode = PictureBoxSizeMode.CenterImage;
            this.lblWRAnzahlInfo.TabIndex = 21;
            this.lblWRAnzahlInfo.TabStop = false;
            this.lblWRAnzahlInfo.Tag = "WRAnzahlInfo";
            //
            // lblWRAnzahl
            //
            this.lblWRAnzahl.AutoSize = true;
            this.lblWRAnzahl.Location = new Point(630, 28);
            this.lblWRAnzahl.Name = "lblWRAnzahl";
            this.lblWRAnzahl.Size = new Size(18, 13);
            this.lblWRAnzahl.TabIndex = 14;
            this.lblWRAnzahl.Text = "00";
            //
            // ultraGroupBox3
            //
            this.ultraGroupBox3.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.ultraGroupBox3.BorderStyle = GruppenRahmenStil;
            this.ultraGroupBox3.Location = new Point(30, 16);
            this.ultraGroupBox3.Name = "ultraGroupBox3";
            this.ultraGroupBox3.Size = new Size(212, 38);
            this.ultraGroupBox3.TabIndex = 12;
            //
            // ultraGroupBox2
            //
            this.ultraGroupBox2.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.ultraGroupBox2.BorderStyle = GruppenRahmenStil;
            this.ultraGroupBox2.Location = new Point(280, 0);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.Size = new Size(348, 38);
            this.ultraGroupBox2.TabIndex = 13;
            //
            // pictureBox3
            //
            this.pictureBox3.BackColor = Color.Transparent;
            this.pictureBox3.Image = (Image)(resources.GetObject("pictureBox3.Image"));
            this.pictureBox3.Location = new Point(240, 12);
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.Size = new Size(53, 56);
            this.pictureBox3.SizeMode = PictureBoxSizeMode.Zoom;
            this.pictureBox3.TabIndex = 26;
            this.pictureBox3.TabStop = false;
            //
            // ZweierVerschaltungsbox
            //
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.panel1);
            this.Name = "ZweierVerschaltungsbox";
            this.Size = new Size(798, 83);
            this.Controls.SetChildIndex(this.panel1, 0);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            ((ISupportInitialize)(this.lblModulAnzahlInfo)).EndInit();
            ((ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            ((ISupportInitialize)(this.lblWRAnzahlInfo)).EndInit();
            ((ISupportInitialize)(this.ultraGroupBox3)).EndInit();
            ((ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            ((ISupportInitialize)(this.pictureBox3)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion Windows Form Designer generated code


        #region Overridden Methods

        /// <summary>
        /// Erzeugt die Verschaltungsbox
        /// </summary>
        public override AbstractVerschaltungsbox ErzeugeVerschaltungsbox()
        {
            // Returns a fresh instance built by the constructor, not a copy of this instance's
            // state.
            return new ZweierVerschaltungsbox();
        }


        public override void Load()
        {
            // Registers the inherited click and double-click handling, starting at this control.
            SetClickEvent(this);
            SetDoubleClickEvent(this);

            //Klick-Ereignis einrichten
            lblWRAnzahlInfo.MouseClick += Abstract_MouseEnter;
            // Both info icons share one handler; their Tag values, set in InitializeComponent, are
            // "WRAnzahlInfo" and "ModulAnzahlInfo".
            lblModulAnzahlInfo.MouseClick += Abstract_MouseEnter;

            lblWRAnzahl.Text = WRObj1.Haeufigkeit + "MXQQZaWUoCAdfjbCtJz";
            // The module label shows the sum of both groups' Haeufigkeit values; for example, 3 +
            // 2 gives 5 followed by the literal suffix.
            lblModulAnzahl.Text = (WRObj1.Haeufigkeit + WRObj2.Haeufigkeit) + "KNfbQ3f4n6ZSmfjfqVC";
            lblWRAnzahl1.Text = WRObj2.Haeufigkeit + "zv7Ixg83FbfMwDfWpIC";

            // Only the second sub-control receives the field colour, and it is set before that
            // control's Load runs.
            aTeilVS1.ModulFeldFarbe = ModulFeldFarbe;

            //Controls laden
            aTeilVS.Load();
            aTeilWR.Load();
            aTeilVS1.Load();
        }


        /// <summary>
        /// Adapt grows heights from their current values. For example, if aTeilVS has 4 MPP
        /// entries, ultraGroupBox2 grows from 38 to 38 + 20*2 = 78, ultraGroupBox1 moves to Top 82,
        /// and the control height becomes 82 + 38 + 12 = 132.
        /// </summary>
        public override void Adapt()
        {
            //Größe der Boxen an die Wechselrichterzeilen anpassen, falls mehr als 2 Wr
            if (aTeilVS.WR.MppListe.Count > 2)
            {
                //Höhe der 1. Liste passt sich an Anzahl der Wechselichter in dieser Liste an
                ultraGroupBox2.Height = ultraGroupBox2.Height + 20 * (aTeilVS.WR.MppListe.Count - 2);

                //2. Liste beginnt unter 1. Box
                ultraGroupBox1.Top = ultraGroupBox2.Height + 4;

                //Gesamthöhe anpassen, damit die Liste und der VBox-Rahmen nicht überlagernde
                this.Height = ultraGroupBox1.Top + ultraGroupBox1.Height + 12;
                // The count labels are placed 10 pixels above the bottom of their box. The info
                // icons are placed 10 pixels above their box's vertical midpoint.
                lblWRAnzahl.Top = ultraGroupBox2.Height - 10;
                lblWRAnzahl1.Top = ultraGroupBox1.Top + ultraGroupBox1.Height - 10;
                lblWRAnzahlInfo.Top = ultraGroupBox2.Height / 2 - 10;
                lblModulAnzahlInfo.Top = ultraGroupBox1.Top + ultraGroupBox1.Height / 2 - 10;
                // With 4 entries the offset is 3*(4-3) = 3, so Left = 280 + 348 - 3 = 625.
                lblWRAnzahl.Left = ultraGroupBox2.Left + ultraGroupBox2.Width - 3 * (aTeilVS.WR.MppListe.Count - 3);
            }

            //Größe der Boxen an die Wechselrichterzeilen anpassen, falls mehr als 2 Wr
            if (aTeilVS1.WR.MppListe.Count > 2)
            {
                //Höhe der 2. Liste passt sich an Anzahl der Wechselichter in dieser Liste an
                ultraGroupBox1.Height = ultraGroupBox1.Height + 20 * (aTeilVS1.WR.MppListe.Count - 2);

                // This uses ultraGroupBox1.Top, which the first block may already have moved. The
                // order of the two blocks therefore matters. With both lists at 4 entries, the
                // height becomes 82 + 78 + 12 = 172.
                this.Height = ultraGroupBox1.Top + ultraGroupBox1.Height + 12;
                lblWRAnzahl1.Top = ultraGroupBox1.Top + ultraGroupBox1.Height - 10;
                lblModulAnzahlInfo.Top = ultraGroupBox1.Top + ultraGroupBox1.Height / 2 - 10;
            }


            //Linienhöhe an Höhe der Verschaltungsbox anpassen
            pictureBox3.Height = this.Height - 26;

            //Wechselrichtergruppe am linken Rand der Verschaltungsbox mittig platzieren
            ultraGroupBox3.Top = this.Height / 2 - ultraGroupBox3.Height / 2;

            //Überblickbezeichnung für Modulanzahl platzieren
            lblModulAnzahl.Top = ultraGroupBox3.Top + 25;
        }



        #endregion Overridden Methods
    }
}
