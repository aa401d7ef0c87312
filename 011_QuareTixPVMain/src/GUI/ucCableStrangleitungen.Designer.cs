namespace QuareTix.PV.Main.GUI
{
    partial class ucCableStrangleitungen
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucCableStrangleitungen));
            this.groupBoxInhalt = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabelStrangleitungen = new Infragistics.Win.Misc.UltraLabel();
            this.linkLabelAusklappen = new System.Windows.Forms.LinkLabel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxInhalt)).BeginInit();
            this.groupBoxInhalt.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxInhalt
            // 
            this.groupBoxInhalt.Controls.Add(this.ultraLabelStrangleitungen);
            this.groupBoxInhalt.Controls.Add(this.linkLabelAusklappen);
            resources.ApplyResources(this.groupBoxInhalt, "groupBoxInhalt");
            this.groupBoxInhalt.Name = "groupBoxInhalt";
            // 
            // ultraLabelStrangleitungen
            // 
            resources.ApplyResources(this.ultraLabelStrangleitungen, "ultraLabelStrangleitungen");
            this.ultraLabelStrangleitungen.Name = "ultraLabelStrangleitungen";
            // 
            // linkLabelAusklappen
            // 
            resources.ApplyResources(this.linkLabelAusklappen, "linkLabelAusklappen");
            this.linkLabelAusklappen.Name = "linkLabelAusklappen";
            this.linkLabelAusklappen.TabStop = true;
            this.linkLabelAusklappen.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelAusklappen_Click);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.panel1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.groupBoxInhalt, 1, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.Color.LightSkyBlue;
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // ucCableStrangleitungen
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ucCableStrangleitungen";
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxInhalt)).EndInit();
            this.groupBoxInhalt.ResumeLayout(false);
            this.groupBoxInhalt.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.LinkLabel linkLabelAusklappen;
        public Infragistics.Win.Misc.UltraLabel ultraLabelStrangleitungen;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Panel panel1;
        public Infragistics.Win.Misc.UltraGroupBox groupBoxInhalt;
    }
}
