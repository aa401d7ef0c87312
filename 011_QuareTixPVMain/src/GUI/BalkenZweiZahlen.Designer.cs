namespace QuareTix.PV.Main.GUI
{
    partial class BalkenZweiZahlen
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BalkenZweiZahlen));
            this.absoluteVal = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.relativeVal = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.absoluteVal)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.relativeVal)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // absoluteVal
            // 
            this.absoluteVal.AlwaysInEditMode = true;
            resources.ApplyResources(this.absoluteVal, "absoluteVal");
            this.absoluteVal.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.absoluteVal.MaskInput = "nn,n";
            this.absoluteVal.MaxValue = 200;
            this.absoluteVal.MinValue = 0;
            this.absoluteVal.Name = "absoluteVal";
            this.absoluteVal.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.absoluteVal.PromptChar = ' ';
            this.absoluteVal.ValueChanged += new System.EventHandler(this.control_ValueChanged);
            this.absoluteVal.ValidationError += new Infragistics.Win.UltraWinEditors.UltraNumericEditorBase.ValidationErrorEventHandler(this.myErrorHandler);
            // 
            // relativeVal
            // 
            this.relativeVal.AlwaysInEditMode = true;
            resources.ApplyResources(this.relativeVal, "relativeVal");
            this.relativeVal.MaskInput = "nn,n";
            this.relativeVal.MaxValue = 1000;
            this.relativeVal.MinValue = 0;
            this.relativeVal.Name = "relativeVal";
            this.relativeVal.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.relativeVal.PromptChar = ' ';
            this.relativeVal.ValueChanged += new System.EventHandler(this.control_ValueChanged);
            this.relativeVal.ValidationError += new Infragistics.Win.UltraWinEditors.UltraNumericEditorBase.ValidationErrorEventHandler(this.myErrorHandler);
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // BalkenZweiZahlen
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.absoluteVal);
            this.Controls.Add(this.relativeVal);
            this.Controls.Add(this.pictureBox1);
            this.Name = "BalkenZweiZahlen";
            ((System.ComponentModel.ISupportInitialize)(this.absoluteVal)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.relativeVal)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Infragistics.Win.UltraWinEditors.UltraNumericEditor absoluteVal;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor relativeVal;
        private System.Windows.Forms.PictureBox pictureBox1;

    }
}
