namespace QuareTix.PV.Main.GUI
{
    partial class ucCableDCHauptleitung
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucCableDCHauptleitung));
            this.groupBoxInhalt = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabelUngekoppelte = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabelDCLeitung = new Infragistics.Win.Misc.UltraLabel();
            this.linkLabelAusklappen = new System.Windows.Forms.LinkLabel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.groupBoxInhalt.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxInhalt
            // 
            this.groupBoxInhalt.Controls.Add(this.ultraLabelUngekoppelte);
            this.groupBoxInhalt.Controls.Add(this.ultraLabelDCLeitung);
            this.groupBoxInhalt.Controls.Add(this.linkLabelAusklappen);
            resources.ApplyResources(this.groupBoxInhalt, "groupBoxInhalt");
            this.groupBoxInhalt.Name = "groupBoxInhalt";
            this.groupBoxInhalt.TabStop = false;
            // 
            // ultraLabelUngekoppelte
            // 
            resources.ApplyResources(this.ultraLabelUngekoppelte, "ultraLabelUngekoppelte");
            this.ultraLabelUngekoppelte.Name = "ultraLabelUngekoppelte";
            // 
            // ultraLabelDCLeitung
            // 
            resources.ApplyResources(this.ultraLabelDCLeitung, "ultraLabelDCLeitung");
            this.ultraLabelDCLeitung.Name = "ultraLabelDCLeitung";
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
            this.panel1.BackColor = System.Drawing.Color.FromArgb(0, 192, 0);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // ucCableDCHauptleitung
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ucCableDCHauptleitung";
            this.groupBoxInhalt.ResumeLayout(false);
            this.groupBoxInhalt.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.LinkLabel linkLabelAusklappen;
        public Infragistics.Win.Misc.UltraGroupBox groupBoxInhalt;
        public Infragistics.Win.Misc.UltraLabel ultraLabelDCLeitung;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Panel panel1;
        public Infragistics.Win.Misc.UltraLabel ultraLabelUngekoppelte;
    }
}
