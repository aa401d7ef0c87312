namespace QuareTix.PV.Main.GUI
{
    public partial class FormACNetz
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button btnCalc;
        private System.Windows.Forms.Button btnDefault;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Panel panelACVerluste;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.ComboBox cmbPhases;
        private System.Windows.Forms.Label labelVoltage;
        private System.Windows.Forms.Label labelLossesCaption;
        private System.Windows.Forms.ComboBox cmbFrequency;
        private System.Windows.Forms.Label labelVoltageCaption;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ultraNumericEditorV;
        private System.Windows.Forms.Label labelPhases;
        private System.Windows.Forms.Label labelPercent;
        private System.Windows.Forms.CheckBox checkBoxAbregelung;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ultraNumericAbregelung;
        private System.Windows.Forms.Label lblPAbregelung;
        private System.Windows.Forms.Label labelShiftFactor;
        private System.Windows.Forms.Label labelShiftFactorInfo;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ultraNumericMeasureSV;
        private System.Windows.Forms.Label labelCO2;
        private System.Windows.Forms.Label lblCO2;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ultraNumericCO2;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormACNetz));
            this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnCalc = new System.Windows.Forms.Button();
            this.btnDefault = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.panelACVerluste = new System.Windows.Forms.Panel();
            this.labelCO2 = new System.Windows.Forms.Label();
            this.lblCO2 = new System.Windows.Forms.Label();
            this.ultraNumericCO2 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ultraNumericMeasureSV = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelShiftFactor = new System.Windows.Forms.Label();
            this.labelShiftFactorInfo = new System.Windows.Forms.Label();
            this.ultraNumericAbregelung = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblPAbregelung = new System.Windows.Forms.Label();
            this.checkBoxAbregelung = new System.Windows.Forms.CheckBox();
            this.labelPercent = new System.Windows.Forms.Label();
            this.labelPhases = new System.Windows.Forms.Label();
            this.cmbPhases = new System.Windows.Forms.ComboBox();
            this.labelVoltage = new System.Windows.Forms.Label();
            this.labelLossesCaption = new System.Windows.Forms.Label();
            this.cmbFrequency = new System.Windows.Forms.ComboBox();
            this.labelVoltageCaption = new System.Windows.Forms.Label();
            this.ultraNumericEditorV = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tableLayoutPanel.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.panelACVerluste.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericCO2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericMeasureSV).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericAbregelung).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericEditorV).BeginInit();
            this.SuspendLayout();

            // tableLayoutPanel
            resources.ApplyResources(this.tableLayoutPanel, "tableLayoutPanel");
            this.tableLayoutPanel.Controls.Add(this.panelButtons, 0, 1);
            this.tableLayoutPanel.Controls.Add(this.panelACVerluste, 0, 0);
            this.tableLayoutPanel.Name = "tableLayoutPanel";
            this.tableLayoutPanel.SetColumnSpan(this.panelButtons, 3);

            // panelButtons
            this.panelButtons.Controls.Add(this.btnHelp);
            this.panelButtons.Controls.Add(this.btnCalc);
            this.panelButtons.Controls.Add(this.btnDefault);
            this.panelButtons.Controls.Add(this.btnCancel);
            this.panelButtons.Controls.Add(this.btnOk);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";

            // btnHelp
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Image = Images.help;
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);

            // btnCalc
            resources.ApplyResources(this.btnCalc, "btnCalc");
            this.btnCalc.Name = "btnCalc";
            this.btnCalc.UseVisualStyleBackColor = true;
            this.btnCalc.Click += new System.EventHandler(this.btnCalc_Click);

            // btnDefault
            resources.ApplyResources(this.btnDefault, "btnDefault");
            this.btnDefault.Name = "btnDefault";
            this.btnDefault.UseVisualStyleBackColor = true;
            this.btnDefault.Click += new System.EventHandler(this.btnDefault_Click);

            // btnCancel
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;

            // btnOk
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);

            // panelACVerluste
            this.panelACVerluste.BackColor = System.Drawing.Color.FromArgb(240, 246, 254);
            this.tableLayoutPanel.SetColumnSpan(this.panelACVerluste, 3);
            this.panelACVerluste.Controls.Add(this.labelCO2);
            this.panelACVerluste.Controls.Add(this.lblCO2);
            this.panelACVerluste.Controls.Add(this.ultraNumericCO2);
            this.panelACVerluste.Controls.Add(this.ultraNumericMeasureSV);
            this.panelACVerluste.Controls.Add(this.labelShiftFactor);
            this.panelACVerluste.Controls.Add(this.labelShiftFactorInfo);
            this.panelACVerluste.Controls.Add(this.ultraNumericAbregelung);
            this.panelACVerluste.Controls.Add(this.lblPAbregelung);
            this.panelACVerluste.Controls.Add(this.checkBoxAbregelung);
            this.panelACVerluste.Controls.Add(this.labelPercent);
            this.panelACVerluste.Controls.Add(this.labelPhases);
            this.panelACVerluste.Controls.Add(this.cmbPhases);
            this.panelACVerluste.Controls.Add(this.labelVoltage);
            this.panelACVerluste.Controls.Add(this.labelLossesCaption);
            this.panelACVerluste.Controls.Add(this.cmbFrequency);
            this.panelACVerluste.Controls.Add(this.labelVoltageCaption);
            this.panelACVerluste.Controls.Add(this.ultraNumericEditorV);
            resources.ApplyResources(this.panelACVerluste, "panelACVerluste");
            this.panelACVerluste.Name = "panelACVerluste";

            // labelCO2
            resources.ApplyResources(this.labelCO2, "labelCO2");
            this.labelCO2.Name = "labelCO2";

            // lblCO2
            resources.ApplyResources(this.lblCO2, "lblCO2");
            this.lblCO2.Name = "lblCO2";
            this.lblCO2.UseCompatibleTextRendering = true;

            // ultraNumericCO2
            resources.ApplyResources(this.ultraNumericCO2, "ultraNumericCO2");
            this.ultraNumericCO2.MaxValue = 0D;
            this.ultraNumericCO2.MinValue = 0;
            this.ultraNumericCO2.Name = "ultraNumericCO2";
            this.ultraNumericCO2.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ultraNumericCO2.PromptChar = ' ';

            // ultraNumericMeasureSV
            resources.ApplyResources(this.ultraNumericMeasureSV, "ultraNumericMeasureSV");
            this.ultraNumericMeasureSV.Name = "ultraNumericMeasureSV";
            this.ultraNumericMeasureSV.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ultraNumericMeasureSV.PromptChar = ' ';

            // labelShiftFactor
            resources.ApplyResources(this.labelShiftFactor, "labelShiftFactor");
            this.labelShiftFactor.Name = "labelShiftFactor";

            // labelShiftFactorInfo
            resources.ApplyResources(this.labelShiftFactorInfo, "labelShiftFactorInfo");
            this.labelShiftFactorInfo.Name = "labelShiftFactorInfo";

            // ultraNumericAbregelung
            resources.ApplyResources(this.ultraNumericAbregelung, "ultraNumericAbregelung");
            this.ultraNumericAbregelung.MaxValue = 100D;
            this.ultraNumericAbregelung.MinValue = 5D;
            this.ultraNumericAbregelung.Name = "ultraNumericAbregelung";
            this.ultraNumericAbregelung.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ultraNumericAbregelung.PromptChar = ' ';

            // lblPAbregelung
            resources.ApplyResources(this.lblPAbregelung, "lblPAbregelung");
            this.lblPAbregelung.Name = "lblPAbregelung";

            // checkBoxAbregelung
            resources.ApplyResources(this.checkBoxAbregelung, "checkBoxAbregelung");
            this.checkBoxAbregelung.Name = "checkBoxAbregelung";
            this.checkBoxAbregelung.UseCompatibleTextRendering = true;
            this.checkBoxAbregelung.UseVisualStyleBackColor = true;
            this.checkBoxAbregelung.CheckedChanged += new System.EventHandler(this.checkBoxAbregelung_CheckedChanged);

            // labelPercent
            resources.ApplyResources(this.labelPercent, "labelPercent");
            this.labelPercent.Name = "labelPercent";

            // labelPhases
            resources.ApplyResources(this.labelPhases, "labelPhases");
            this.labelPhases.Name = "labelPhases";

            // cmbPhases
            this.cmbPhases.Items.AddRange(new object[]
            {
                resources.GetString("cmbPhases.Items"),
                resources.GetString("cmbPhases.Items1")
            });
            resources.ApplyResources(this.cmbPhases, "cmbPhases");
            this.cmbPhases.Name = "cmbPhases";
            this.cmbPhases.SelectedIndexChanged += new System.EventHandler(this.cmbPhases_SelectedIndexChanged);

            // labelVoltage
            resources.ApplyResources(this.labelVoltage, "labelVoltage");
            this.labelVoltage.Name = "labelVoltage";

            // labelLossesCaption
            resources.ApplyResources(this.labelLossesCaption, "labelLossesCaption");
            this.labelLossesCaption.Name = "labelLossesCaption";

            // cmbFrequency
            this.cmbFrequency.Items.AddRange(new object[]
            {
                resources.GetString("cmbFrequency.Items"),
                resources.GetString("cmbFrequency.Items1")
            });
            resources.ApplyResources(this.cmbFrequency, "cmbFrequency");
            this.cmbFrequency.Name = "cmbFrequency";

            // labelVoltageCaption
            resources.ApplyResources(this.labelVoltageCaption, "labelVoltageCaption");
            this.labelVoltageCaption.Name = "labelVoltageCaption";

            // ultraNumericEditorV
            resources.ApplyResources(this.ultraNumericEditorV, "ultraNumericEditorV");
            this.ultraNumericEditorV.MaxValue = 100D;
            this.ultraNumericEditorV.MinValue = 0;
            this.ultraNumericEditorV.Name = "ultraNumericEditorV";
            this.ultraNumericEditorV.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.ultraNumericEditorV.PromptChar = ' ';
            this.ultraNumericEditorV.Value = 5D;

            // FormACNetz
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormACNetz";
            this.ShowIcon = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormACNetz_HelpRequested);
            this.tableLayoutPanel.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.panelACVerluste.ResumeLayout(false);
            this.panelACVerluste.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericCO2).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericMeasureSV).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericAbregelung).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.ultraNumericEditorV).EndInit();
            this.ResumeLayout(false);
        }
    }
}
