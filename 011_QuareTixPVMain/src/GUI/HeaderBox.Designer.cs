namespace QuareTix.PV.Main.GUI
{
    partial class HeaderBox
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HeaderBox));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            this.AnlageUltraGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.VertIndicator = new System.Windows.Forms.PictureBox();
            this.BarASU = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.SchieflastASU = new System.Windows.Forms.Label();
            this.AnlageNmberLabel = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.AnlageUltraGroupBox)).BeginInit();
            this.AnlageUltraGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.VertIndicator)).BeginInit();
            this.SuspendLayout();
            // 
            // AnlageUltraGroupBox
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            appearance1.BackColor2 = System.Drawing.Color.White;
            appearance1.BorderColor = System.Drawing.Color.Transparent;
            appearance1.ForeColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            this.AnlageUltraGroupBox.Appearance = appearance1;
            this.AnlageUltraGroupBox.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedSoft;
            appearance2.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this.AnlageUltraGroupBox.ContentAreaAppearance = appearance2;
            this.AnlageUltraGroupBox.Controls.Add(this.VertIndicator);
            this.AnlageUltraGroupBox.Controls.Add(this.BarASU);
            this.AnlageUltraGroupBox.Controls.Add(this.SchieflastASU);
            this.AnlageUltraGroupBox.Controls.Add(this.AnlageNmberLabel);
            resources.ApplyResources(this.AnlageUltraGroupBox, "AnlageUltraGroupBox");
            this.AnlageUltraGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            this.AnlageUltraGroupBox.Name = "AnlageUltraGroupBox";
            // 
            // VertIndicator
            // 
            this.VertIndicator.Cursor = System.Windows.Forms.Cursors.Hand;
            this.VertIndicator.Image = global::QuareTix.PV.Main.Images.meldungen_info;
            resources.ApplyResources(this.VertIndicator, "VertIndicator");
            this.VertIndicator.Name = "VertIndicator";
            this.VertIndicator.TabStop = false;
            // 
            // BarASU
            // 
            this.BarASU.BorderShadowColor = System.Drawing.Color.Empty;
            resources.ApplyResources(this.BarASU, "BarASU");
            this.BarASU.Name = "BarASU";
            // 
            // SchieflastASU
            // 
            resources.ApplyResources(this.SchieflastASU, "SchieflastASU");
            this.SchieflastASU.Name = "SchieflastASU";
            // 
            // AnlageNmberLabel
            // 
            resources.ApplyResources(this.AnlageNmberLabel, "AnlageNmberLabel");
            this.AnlageNmberLabel.Name = "AnlageNmberLabel";
            // 
            // toolTip1
            // 
            this.toolTip1.AutomaticDelay = 300;
            this.toolTip1.AutoPopDelay = 20000;
            this.toolTip1.InitialDelay = 300;
            this.toolTip1.ReshowDelay = 0;
            this.toolTip1.ToolTipTitle = "Fehlermeldungen";
            // 
            // HeaderBox
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.AnlageUltraGroupBox);
            this.Name = "HeaderBox";
            ((System.ComponentModel.ISupportInitialize)(this.AnlageUltraGroupBox)).EndInit();
            this.AnlageUltraGroupBox.ResumeLayout(false);
            this.AnlageUltraGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.VertIndicator)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private Infragistics.Win.Misc.UltraGroupBox AnlageUltraGroupBox;
        private System.Windows.Forms.Label AnlageNmberLabel;
        private System.Windows.Forms.ToolTip toolTip1;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox BarASU;
        private System.Windows.Forms.Label SchieflastASU;
        private System.Windows.Forms.PictureBox VertIndicator;
    }
}
