namespace QuareTix.PV.Main.GUI
{
    partial class ucCableMPPTracker
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucCableMPPTracker));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.linkLabelVertical = new System.Windows.Forms.LinkLabel();
            this.ultraLabelMPPAuswahl = new Infragistics.Win.Misc.UltraLabel();
            this.comboBoxMPPTrackerAuswahl = new System.Windows.Forms.ComboBox();
            this.ultraLabelAnzahlSträngeInFeld = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabelAnzahlSträngeInFeldValue = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabelMaxAnzahlStrings = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabelMaxAnzahlSträngeValue = new Infragistics.Win.Misc.UltraLabel();
            this.checkBoxZusammenfassenDerStränge = new System.Windows.Forms.CheckBox();
            this.comboBoxZusammenfassenDerStränge = new System.Windows.Forms.ComboBox();
            this.ultraLabelDCTrennschalter = new Infragistics.Win.Misc.UltraLabel();
            this.comboBoxDCTrennschalter = new System.Windows.Forms.ComboBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.panelTrenner = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.linkLabelVertical);
            this.ultraGroupBox1.Controls.Add(this.ultraLabelMPPAuswahl);
            this.ultraGroupBox1.Controls.Add(this.comboBoxMPPTrackerAuswahl);
            this.ultraGroupBox1.Controls.Add(this.ultraLabelAnzahlSträngeInFeld);
            this.ultraGroupBox1.Controls.Add(this.ultraLabelAnzahlSträngeInFeldValue);
            this.ultraGroupBox1.Controls.Add(this.ultraLabelMaxAnzahlStrings);
            this.ultraGroupBox1.Controls.Add(this.ultraLabelMaxAnzahlSträngeValue);
            this.ultraGroupBox1.Controls.Add(this.checkBoxZusammenfassenDerStränge);
            this.ultraGroupBox1.Controls.Add(this.comboBoxZusammenfassenDerStränge);
            this.ultraGroupBox1.Controls.Add(this.ultraLabelDCTrennschalter);
            this.ultraGroupBox1.Controls.Add(this.comboBoxDCTrennschalter);
            resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            // 
            // linkLabelVertical
            // 
            resources.ApplyResources(this.linkLabelVertical, "linkLabelVertical");
            this.linkLabelVertical.Name = "linkLabelVertical";
            this.linkLabelVertical.TabStop = true;
            this.linkLabelVertical.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelVertical_LinkClicked);
            // 
            // ultraLabelMPPAuswahl
            // 
            resources.ApplyResources(this.ultraLabelMPPAuswahl, "ultraLabelMPPAuswahl");
            this.ultraLabelMPPAuswahl.Name = "ultraLabelMPPAuswahl";
            // 
            // comboBoxMPPTrackerAuswahl
            // 
            this.comboBoxMPPTrackerAuswahl.FormattingEnabled = true;
            this.comboBoxMPPTrackerAuswahl.Items.AddRange(new object[] {
            resources.GetString("comboBoxMPPTrackerAuswahl.Items"),
            resources.GetString("comboBoxMPPTrackerAuswahl.Items1"),
            resources.GetString("comboBoxMPPTrackerAuswahl.Items2")});
            resources.ApplyResources(this.comboBoxMPPTrackerAuswahl, "comboBoxMPPTrackerAuswahl");
            this.comboBoxMPPTrackerAuswahl.Name = "comboBoxMPPTrackerAuswahl";
            this.comboBoxMPPTrackerAuswahl.SelectedIndexChanged += new System.EventHandler(this.comboBoxMPPTrackerAuswahl_SelectedIndexChanged);
            // 
            // ultraLabelAnzahlSträngeInFeld
            // 
            resources.ApplyResources(this.ultraLabelAnzahlSträngeInFeld, "ultraLabelAnzahlSträngeInFeld");
            this.ultraLabelAnzahlSträngeInFeld.Name = "ultraLabelAnzahlSträngeInFeld";
            // 
            // ultraLabelAnzahlSträngeInFeldValue
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            this.ultraLabelAnzahlSträngeInFeldValue.Appearance = appearance1;
            resources.ApplyResources(this.ultraLabelAnzahlSträngeInFeldValue, "ultraLabelAnzahlSträngeInFeldValue");
            this.ultraLabelAnzahlSträngeInFeldValue.Name = "ultraLabelAnzahlSträngeInFeldValue";
            // 
            // ultraLabelMaxAnzahlStrings
            // 
            resources.ApplyResources(this.ultraLabelMaxAnzahlStrings, "ultraLabelMaxAnzahlStrings");
            this.ultraLabelMaxAnzahlStrings.Name = "ultraLabelMaxAnzahlStrings";
            // 
            // ultraLabelMaxAnzahlSträngeValue
            // 
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            appearance2.ForceApplyResources = "FontData|";
            this.ultraLabelMaxAnzahlSträngeValue.Appearance = appearance2;
            resources.ApplyResources(this.ultraLabelMaxAnzahlSträngeValue, "ultraLabelMaxAnzahlSträngeValue");
            this.ultraLabelMaxAnzahlSträngeValue.Name = "ultraLabelMaxAnzahlSträngeValue";
            // 
            // checkBoxZusammenfassenDerStränge
            // 
            resources.ApplyResources(this.checkBoxZusammenfassenDerStränge, "checkBoxZusammenfassenDerStränge");
            this.checkBoxZusammenfassenDerStränge.Name = "checkBoxZusammenfassenDerStränge";
            this.checkBoxZusammenfassenDerStränge.UseVisualStyleBackColor = true;
            this.checkBoxZusammenfassenDerStränge.CheckedChanged += new System.EventHandler(this.checkBoxZusammenfassenDerStränge_CheckedChanged);
            // 
            // comboBoxZusammenfassenDerStränge
            // 
            this.comboBoxZusammenfassenDerStränge.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxZusammenfassenDerStränge, "comboBoxZusammenfassenDerStränge");
            this.comboBoxZusammenfassenDerStränge.Name = "comboBoxZusammenfassenDerStränge";
            this.comboBoxZusammenfassenDerStränge.SelectedIndexChanged += new System.EventHandler(this.comboBoxZusammenfassenDerStränge_SelectedIndexChanged);
            // 
            // ultraLabelDCTrennschalter
            // 
            resources.ApplyResources(this.ultraLabelDCTrennschalter, "ultraLabelDCTrennschalter");
            this.ultraLabelDCTrennschalter.Name = "ultraLabelDCTrennschalter";
            // 
            // comboBoxDCTrennschalter
            // 
            this.comboBoxDCTrennschalter.FormattingEnabled = true;
            this.comboBoxDCTrennschalter.Items.AddRange(new object[] {
            resources.GetString("comboBoxDCTrennschalter.Items"),
            resources.GetString("comboBoxDCTrennschalter.Items1"),
            resources.GetString("comboBoxDCTrennschalter.Items2")});
            resources.ApplyResources(this.comboBoxDCTrennschalter, "comboBoxDCTrennschalter");
            this.comboBoxDCTrennschalter.Name = "comboBoxDCTrennschalter";
            this.comboBoxDCTrennschalter.SelectedIndexChanged += new System.EventHandler(this.comboBoxDCTrennschalter_SelectedIndexChanged);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.panelTrenner, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.ultraGroupBox1, 1, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // panelTrenner
            // 
            this.panelTrenner.BackColor = System.Drawing.Color.Silver;
            resources.ApplyResources(this.panelTrenner, "panelTrenner");
            this.panelTrenner.Name = "panelTrenner";
            // 
            // ucCableMPPTracker
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ucCableMPPTracker";
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            this.ultraGroupBox1.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private Infragistics.Win.Misc.UltraLabel ultraLabelAnzahlSträngeInFeld;
        private Infragistics.Win.Misc.UltraLabel ultraLabelDCTrennschalter;
        private Infragistics.Win.Misc.UltraLabel ultraLabelMaxAnzahlStrings;
        private System.Windows.Forms.LinkLabel linkLabelVertical;
        public System.Windows.Forms.CheckBox checkBoxZusammenfassenDerStränge;
        public System.Windows.Forms.ComboBox comboBoxZusammenfassenDerStränge;
        public System.Windows.Forms.ComboBox comboBoxDCTrennschalter;
        public Infragistics.Win.Misc.UltraLabel ultraLabelMaxAnzahlSträngeValue;
        public Infragistics.Win.Misc.UltraLabel ultraLabelAnzahlSträngeInFeldValue;
        private Infragistics.Win.Misc.UltraLabel ultraLabelMPPAuswahl;
        public System.Windows.Forms.ComboBox comboBoxMPPTrackerAuswahl;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Panel panelTrenner;
    }
}
