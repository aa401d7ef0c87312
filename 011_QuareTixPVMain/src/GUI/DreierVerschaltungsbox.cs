/*
 * Shows a UserControl with three stacked fields on the right and one field on the left, joined by
 * a brace image, with a watt label for each right-hand field and one for their sum. The
 * constructor builds the designer layout and places the sub-controls aTeilVS, aTeilVS1 and
 * aTeilVS2 into the three right-hand group boxes and aTeilWR into the left one. Load fills the
 * labels and then loads each sub-control. Adapt should run after that, once the MppListe counts
 * are known: it grows the boxes and moves everything below them.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win.Misc;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.GUI
{
    public class DreierVerschaltungsbox : AbstractVerschaltungsbox
    {
        private const GroupBoxBorderStyle FeldRahmenStil = (GroupBoxBorderStyle)13;

        private IContainer components = null;
        private Panel panel1;
        private Label labelKenngrößeFeld1;
        private UltraGroupBox ultraGroupBoxFeld4Stränge;
        private PictureBox pictureBoxInfoFeld1;
        private UltraGroupBox ultraGroupBoxFeld1Stränge;
        private Label labelKenngrößeFeld2;
        private PictureBox pictureBoxInfoFeld2;
        private UltraGroupBox ultraGroupBoxFeld2Stränge;
        private Label labelSumme;
        private PictureBox pictureBoxAkkolade;
        private PictureBox pictureBoxInfoFeld3;
        private Label labelKenngrößeFeld3;
        private UltraGroupBox ultraGroupBoxFeld3Stränge;

        #region Windows Form Designer generated code

        /// <summary>
        /// After InitializeComponent and the general control configuration, sets the border colour
        /// of all four group boxes and the font colour of the four watt labels.
        /// </summary>
        public DreierVerschaltungsbox()
        {
            //Required by Designer
            InitializeComponent();

            QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

            ultraGroupBoxFeld1Stränge.ContentAreaAppearance.BorderColor = PV.Main.ProgramConfiguration.ColorsPV.Instance.BorderColor;
            labelKenngrößeFeld1.ForeColor = ProgramConfiguration.ColorsPV.Instance.BordersMainMenuFonts;
            labelKenngrößeFeld2.ForeColor = ProgramConfiguration.ColorsPV.Instance.BordersMainMenuFonts;
            labelSumme.ForeColor = ProgramConfiguration.ColorsPV.Instance.BordersMainMenuFonts;
            labelKenngrößeFeld3.ForeColor = ProgramConfiguration.ColorsPV.Instance.BordersMainMenuFonts;
            ultraGroupBoxFeld2Stränge.ContentAreaAppearance.BorderColor = PV.Main.ProgramConfiguration.ColorsPV.Instance.BorderColor;
            ultraGroupBoxFeld3Stränge.ContentAreaAppearance.BorderColor = PV.Main.ProgramConfiguration.ColorsPV.Instance.BorderColor;
            ultraGroupBoxFeld4Stränge.ContentAreaAppearance.BorderColor = PV.Main.ProgramConfiguration.ColorsPV.Instance.BorderColor;

            //UserControlTeilVerschaltung einbinden
            ultraGroupBoxFeld1Stränge.Controls.Add(aTeilVS);
            // Each right-hand sub-control sits at an inset of 3 inside its group box, and its
            // width is the box width minus 10. With the designer width of 348, this gives 338.
            aTeilVS.Left = 3;
            aTeilVS.Top = 3;
            aTeilVS.Width = ultraGroupBoxFeld1Stränge.Width - 10;
            ultraGroupBoxFeld4Stränge.Controls.Add(aTeilWR);
            aTeilWR.Top = 3;
            aTeilWR.Left = 3;
            // The left box keeps a fixed 200 by 32 size for aTeilWR, inside its designer size of
            // 212 by 38.
            aTeilWR.Width = 200;
            aTeilWR.Height = 32;

            //UserControlTeilVerschaltung1 einbinden
            ultraGroupBoxFeld2Stränge.Controls.Add(aTeilVS1);
            aTeilVS1.Left = 3;
            aTeilVS1.Top = 3;
            aTeilVS1.Width = ultraGroupBoxFeld2Stränge.Width - 10;

            //UserControlTeilVerschaltung2 einbinden
            ultraGroupBoxFeld3Stränge.Controls.Add(aTeilVS2);
            aTeilVS2.Left = 3;
            aTeilVS2.Top = 3;
            aTeilVS2.Width = ultraGroupBoxFeld3Stränge.Width - 10;
        }

        /// <summary>
        /// Returns a new, separately built instance rather than this one. Each call therefore runs
        /// the full constructor again.
        /// </summary>
        public override AbstractVerschaltungsbox ErzeugeVerschaltungsbox()
        {
            return new DreierVerschaltungsbox();
        }

        /// <summary>
        /// Disposes the designer container only when called from Dispose(), not from a finalizer.
        /// It then passes control to the base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(DreierVerschaltungsbox));
            panel1 = new Panel();
            pictureBoxInfoFeld3 = new PictureBox();
            labelKenngrößeFeld3 = new Label();
            ultraGroupBoxFeld3Stränge = new UltraGroupBox();
            labelSumme = new Label();
            labelKenngrößeFeld2 = new Label();
            pictureBoxInfoFeld2 = new PictureBox();
            ultraGroupBoxFeld2Stränge = new UltraGroupBox();
            pictureBoxInfoFeld1 = new PictureBox();
            labelKenngrößeFeld1 = new Label();
            ultraGroupBoxFeld4Stränge = new UltraGroupBox();
            ultraGroupBoxFeld1Stränge = new UltraGroupBox();
            pictureBoxAkkolade = new PictureBox();
            panel1.SuspendLayout();
            ((ISupportInitialize)pictureBoxInfoFeld3).BeginInit();
            ((ISupportInitialize)ultraGroupBoxFeld3Stränge).BeginInit();
            ((ISupportInitialize)pictureBoxInfoFeld2).BeginInit();
            ((ISupportInitialize)ultraGroupBoxFeld2Stränge).BeginInit();
            ((ISupportInitialize)pictureBoxInfoFeld1).BeginInit();
            ((ISupportInitialize)ultraGroupBoxFeld4Stränge).BeginInit();
            ((ISupportInitialize)ultraGroupBoxFeld1Stränge).BeginInit();
            ((ISupportInitialize)pictureBoxAkkolade).BeginInit();
            SuspendLayout();
            // 
            // panel1
            // 
            panel1.Controls.Add(pictureBoxInfoFeld3);
            panel1.Controls.Add(labelKenngrößeFeld3);
            panel1.Controls.Add(ultraGroupBoxFeld3Stränge);
            panel1.Controls.Add(labelSumme);
            panel1.Controls.Add(labelKenngrößeFeld2);
            panel1.Controls.Add(pictureBoxInfoFeld2);
            panel1.Controls.Add(ultraGroupBoxFeld2Stränge);
            panel1.Controls.Add(pictureBoxInfoFeld1);
            panel1.Controls.Add(labelKenngrößeFeld1);
            panel1.Controls.Add(ultraGroupBoxFeld4Stränge);
            panel1.Controls.Add(ultraGroupBoxFeld1Stränge);
            panel1.Controls.Add(pictureBoxAkkolade);
            panel1.Dock = DockStyle.Fill;
            panel1.Location = new Point(0, 0);
            panel1.Name = "panel1";
            panel1.Size = new Size(798, 124);
            panel1.TabIndex = 16;
            // 
            // pictureBoxInfoFeld3
            // 
            pictureBoxInfoFeld3.Cursor = Cursors.Hand;
            pictureBoxInfoFeld3.Image = Images.meldungen_info;
            pictureBoxInfoFeld3.Location = new Point(654, 92);
            pictureBoxInfoFeld3.Name = "pictureBoxInfoFeld3";
            pictureBoxInfoFeld3.Size = new Size(26, 18);
            pictureBoxInfoFeld3.SizeMode = PictureBoxSizeMode.CenterImage;
            pictureBoxInfoFeld3.TabIndex = 28;
            pictureBoxInfoFeld3.TabStop = false;
            pictureBoxInfoFeld3.Tag = "Feld3";
            // 
            // labelKenngrößeFeld3
            // 
            labelKenngrößeFeld3.AutoSize = true;
            labelKenngrößeFeld3.Location = new Point(630, 108);
            labelKenngrößeFeld3.Name = "labelKenngrößeFeld3";
            labelKenngrößeFeld3.Size = new Size(18, 13);
            labelKenngrößeFeld3.TabIndex = 27;
            labelKenngrößeFeld3.Text = "W";
            // 
            // ultraGroupBoxFeld3Stränge
            // 
            ultraGroupBoxFeld3Stränge.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ultraGroupBoxFeld3Stränge.BorderStyle = FeldRahmenStil;
            ultraGroupBoxFeld3Stränge.Location = new Point(280, 83);
            ultraGroupBoxFeld3Stränge.Name = "ultraGroupBoxFeld3Stränge";
            ultraGroupBoxFeld3Stränge.Size = new Size(348, 38);
            ultraGroupBoxFeld3Stränge.TabIndex = 16;
            // 
            // labelSumme
            // 
            labelSumme.AutoSize = true;
            labelSumme.BackColor = Color.Transparent;
            labelSumme.Location = new Point(240, 67);
            labelSumme.Name = "labelSumme";
            labelSumme.Size = new Size(18, 13);
            labelSumme.TabIndex = 25;
            labelSumme.Text = "W";
            // 
            // labelKenngrößeFeld2
            // 
            labelKenngrößeFeld2.AutoSize = true;
            labelKenngrößeFeld2.Location = new Point(630, 67);
            labelKenngrößeFeld2.Name = "labelKenngrößeFeld2";
            labelKenngrößeFeld2.Size = new Size(18, 13);
            labelKenngrößeFeld2.TabIndex = 23;
            labelKenngrößeFeld2.Text = "W";
            // 
            // pictureBoxInfoFeld2
            // 
            pictureBoxInfoFeld2.Cursor = Cursors.Hand;
            pictureBoxInfoFeld2.Image = Images.meldungen_info;
            pictureBoxInfoFeld2.Location = new Point(654, 50);
            pictureBoxInfoFeld2.Name = "pictureBoxInfoFeld2";
            pictureBoxInfoFeld2.Size = new Size(26, 18);
            pictureBoxInfoFeld2.SizeMode = PictureBoxSizeMode.CenterImage;
            pictureBoxInfoFeld2.TabIndex = 22;
            pictureBoxInfoFeld2.TabStop = false;
            pictureBoxInfoFeld2.Tag = "Feld2";
            // 
            // ultraGroupBoxFeld2Stränge
            // 
            ultraGroupBoxFeld2Stränge.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ultraGroupBoxFeld2Stränge.BorderStyle = FeldRahmenStil;
            ultraGroupBoxFeld2Stränge.Location = new Point(280, 42);
            ultraGroupBoxFeld2Stränge.Name = "ultraGroupBoxFeld2Stränge";
            ultraGroupBoxFeld2Stränge.Size = new Size(348, 38);
            ultraGroupBoxFeld2Stränge.TabIndex = 15;
            // 
            // pictureBoxInfoFeld1
            // 
            pictureBoxInfoFeld1.Cursor = Cursors.Hand;
            pictureBoxInfoFeld1.Image = Images.meldungen_info;
            pictureBoxInfoFeld1.Location = new Point(654, 12);
            pictureBoxInfoFeld1.Name = "pictureBoxInfoFeld1";
            pictureBoxInfoFeld1.Size = new Size(26, 18);
            pictureBoxInfoFeld1.SizeMode = PictureBoxSizeMode.CenterImage;
            pictureBoxInfoFeld1.TabIndex = 21;
            pictureBoxInfoFeld1.TabStop = false;
            pictureBoxInfoFeld1.Tag = "Feld1";
            // 
            // labelKenngrößeFeld1
            // 
            labelKenngrößeFeld1.AutoSize = true;
            labelKenngrößeFeld1.Location = new Point(630, 28);
            labelKenngrößeFeld1.Name = "labelKenngrößeFeld1";
            labelKenngrößeFeld1.Size = new Size(18, 13);
            labelKenngrößeFeld1.TabIndex = 14;
            labelKenngrößeFeld1.Text = "W";
            // 
            // ultraGroupBoxFeld4Stränge
            // 
            ultraGroupBoxFeld4Stränge.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ultraGroupBoxFeld4Stränge.BorderStyle = FeldRahmenStil;
            ultraGroupBoxFeld4Stränge.Location = new Point(30, 42);
            ultraGroupBoxFeld4Stränge.Name = "ultraGroupBoxFeld4Stränge";
            ultraGroupBoxFeld4Stränge.Size = new Size(212, 38);
            ultraGroupBoxFeld4Stränge.TabIndex = 12;
            // 
            // ultraGroupBoxFeld1Stränge
            // 
            ultraGroupBoxFeld1Stränge.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            ultraGroupBoxFeld1Stränge.BorderStyle = FeldRahmenStil;
            ultraGroupBoxFeld1Stränge.Location = new Point(280, 0);
            ultraGroupBoxFeld1Stränge.Name = "ultraGroupBoxFeld1Stränge";
            ultraGroupBoxFeld1Stränge.Size = new Size(348, 38);
            ultraGroupBoxFeld1Stränge.TabIndex = 13;
            // 
            // pictureBoxAkkolade
            // 
            pictureBoxAkkolade.BackColor = Color.Transparent;
            pictureBoxAkkolade.Image = (Image)resources.GetObject("pictureBoxAkkolade.Image");
            pictureBoxAkkolade.Location = new Point(240, 12);
            pictureBoxAkkolade.Name = "pictureBoxAkkolade";
            pictureBoxAkkolade.Size = new Size(53, 98);
            pictureBoxAkkolade.SizeMode = PictureBoxSizeMode.Zoom;
            pictureBoxAkkolade.TabIndex = 26;
            pictureBoxAkkolade.TabStop = false;
            // 
            // DreierVerschaltungsbox
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(panel1);
            Name = "DreierVerschaltungsbox";
            Size = new Size(798, 124);
            Controls.SetChildIndex(panel1, 0);
            panel1.ResumeLayout(false);
            panel1.PerformLayout();
            ((ISupportInitialize)pictureBoxInfoFeld3).EndInit();
            ((ISupportInitialize)ultraGroupBoxFeld3Stränge).EndInit();
            ((ISupportInitialize)pictureBoxInfoFeld2).EndInit();
            ((ISupportInitialize)ultraGroupBoxFeld2Stränge).EndInit();
            ((ISupportInitialize)pictureBoxInfoFeld1).EndInit();
            ((ISupportInitialize)ultraGroupBoxFeld4Stränge).EndInit();
            ((ISupportInitialize)ultraGroupBoxFeld1Stränge).EndInit();
            ((ISupportInitialize)pictureBoxAkkolade).EndInit();
            ResumeLayout(false);
        }

        #endregion

        /// <summary>
        /// Load
        /// </summary>
        public override void Load()
        {
            // Wires the click and double-click handlers on this control through the base class
            // before the field-specific handlers below.
            SetClickEvent(this); // In der Abstract-Klasse
            SetDoubleClickEvent(this); // in der Abstract-Klasse

            // Each info image carries a Tag of "Feld1", "Feld2" or "Feld3" set in
            // InitializeComponent. A handler can read this tag to tell the three images apart.
            pictureBoxInfoFeld1.MouseClick += new MouseEventHandler(Abstract_MouseEnter);
            pictureBoxInfoFeld2.MouseClick += new MouseEventHandler(Abstract_MouseEnter);
            pictureBoxInfoFeld3.MouseClick += new MouseEventHandler(Abstract_MouseEnter);
            // Each label shows Haeufigkeit followed by "W ". The sum label adds the three values
            // before appending "W". For example, 100, 200 and 300 give "600W".
            labelKenngrößeFeld1.Text = WRObj1.Haeufigkeit + "W ";
            labelKenngrößeFeld2.Text = WRObj2.Haeufigkeit + "W ";
            labelKenngrößeFeld3.Text = WRObj3.Haeufigkeit + "W ";
            labelSumme.Text = (WRObj1.Haeufigkeit + WRObj2.Haeufigkeit + WRObj3.Haeufigkeit) + "W";

            // Only aTeilVS1 and aTeilVS2 receive this control's ModulFeldFarbe here.
            aTeilVS1.ModulFeldFarbe = ModulFeldFarbe;
            aTeilVS2.ModulFeldFarbe = ModulFeldFarbe;

            //Load
            aTeilVS.Load();
            aTeilWR.Load();
            aTeilVS1.Load();
            aTeilVS2.Load();

        }

        /// <summary>
        /// Passt den UserControl an die Anzahl der Ministrings an
        /// </summary>
        public override void Adapt()
        {
            // Every MppListe entry beyond two adds 20 pixels to the first box. For example, a
            // count of 4 gives 38 + 40 = 78. The second box then moves to Top 82, and the control
            // height becomes 82 + 38 + 12 = 132.
            if (aTeilVS.WR.MppListe.Count > 2)
            {
                ultraGroupBoxFeld1Stränge.Height = ultraGroupBoxFeld1Stränge.Height + 20 * (aTeilVS.WR.MppListe.Count - 2);
                ultraGroupBoxFeld2Stränge.Top = ultraGroupBoxFeld1Stränge.Height + 4;
                Height = ultraGroupBoxFeld2Stränge.Top + ultraGroupBoxFeld2Stränge.Height + 12;
                labelKenngrößeFeld1.Top = ultraGroupBoxFeld1Stränge.Height - 10;
                labelKenngrößeFeld2.Top = ultraGroupBoxFeld2Stränge.Top + ultraGroupBoxFeld2Stränge.Height - 10;
                pictureBoxInfoFeld1.Top = ultraGroupBoxFeld1Stränge.Height / 2 - 10;
                pictureBoxInfoFeld2.Top = ultraGroupBoxFeld2Stränge.Top + ultraGroupBoxFeld2Stränge.Height / 2 - 10;
                // Shifts the watt label left by 3 pixels for each entry beyond three. A count of 4
                // gives 280 + 348 - 3 = 625.
                labelKenngrößeFeld1.Left = ultraGroupBoxFeld1Stränge.Left + ultraGroupBoxFeld1Stränge.Width - 3 * (aTeilVS.WR.MppListe.Count - 3);

            }
            // This block also runs when only the first box grew. In that case the third box and
            // the second row's label and image still need to move down under the shifted second
            // box.
            if ((aTeilVS.WR.MppListe.Count > 2) || (aTeilVS1.WR.MppListe.Count > 2))
            {
                if (aTeilVS1.WR.MppListe.Count > 2)
                    ultraGroupBoxFeld2Stränge.Height = ultraGroupBoxFeld2Stränge.Height + 20 * (aTeilVS1.WR.MppListe.Count - 2);
                // Uses the second box's height as it is now, which may already include the growth
                // from aTeilVS1 added just above.
                ultraGroupBoxFeld3Stränge.Top = ultraGroupBoxFeld2Stränge.Top + ultraGroupBoxFeld2Stränge.Height + 4;
                Height = ultraGroupBoxFeld3Stränge.Top + ultraGroupBoxFeld3Stränge.Height + 12;
                labelKenngrößeFeld2.Top = ultraGroupBoxFeld2Stränge.Top + ultraGroupBoxFeld2Stränge.Height - 10;
                labelKenngrößeFeld3.Top = ultraGroupBoxFeld3Stränge.Top + ultraGroupBoxFeld3Stränge.Height - 10;
                pictureBoxInfoFeld2.Top = ultraGroupBoxFeld2Stränge.Top + ultraGroupBoxFeld2Stränge.Height / 2 - 10;
                pictureBoxInfoFeld3.Top = ultraGroupBoxFeld3Stränge.Top + ultraGroupBoxFeld3Stränge.Height / 2 - 10;
                if (aTeilVS1.WR.MppListe.Count > 2)
                    labelKenngrößeFeld2.Left = ultraGroupBoxFeld2Stränge.Left + ultraGroupBoxFeld2Stränge.Width - 3 * (aTeilVS1.WR.MppListe.Count - 3);

            }
            // Grows the third box in place at whatever Top it has at this point. If neither
            // earlier block ran, that is the designer value of 83.
            if (aTeilVS2.WR.MppListe.Count > 2)
            {
                ultraGroupBoxFeld3Stränge.Height = ultraGroupBoxFeld3Stränge.Height + 20 * (aTeilVS2.WR.MppListe.Count - 2);
                Height = ultraGroupBoxFeld3Stränge.Top + ultraGroupBoxFeld3Stränge.Height + 12;
                labelKenngrößeFeld3.Top = ultraGroupBoxFeld3Stränge.Top + ultraGroupBoxFeld3Stränge.Height - 10;
                pictureBoxInfoFeld3.Top = ultraGroupBoxFeld3Stränge.Top + ultraGroupBoxFeld3Stränge.Height / 2 - 10;
            }
            // Runs on every call, even when nothing grew. It stretches the brace to the final
            // height minus 26, centres the left box vertically, and sets the sum label 25 pixels
            // below that box's top.
            pictureBoxAkkolade.Height = Height - 26;
            ultraGroupBoxFeld4Stränge.Top = Height / 2 - ultraGroupBoxFeld4Stränge.Height / 2;
            labelSumme.Top = ultraGroupBoxFeld4Stränge.Top + 25;
        }
    }
}
