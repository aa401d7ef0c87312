namespace QuareTix.PV.Main.GUI
{
    partial class FormLaderegelung
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonOk;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelParameters;
        private System.Windows.Forms.Label labelVoltageHeader;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericChargeTime3;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericChargeTime2;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericCycle2;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericChargeTime1;
        private System.Windows.Forms.Label labelTimeHeader;
        private System.Windows.Forms.Label labelCycleHeader;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericChargeVoltage3;
        private System.Windows.Forms.Label labelChargeVoltage3;
        private System.Windows.Forms.Label labelChargeVoltage2;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericChargeVoltage2;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericFloatVoltage;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericChargeVoltage1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericCycle3;
        private System.Windows.Forms.Label labelChargeVoltage1;
        private System.Windows.Forms.Label labelFloatVoltage;
        private System.Windows.Forms.Label labelChargeMaxPercent;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericChargeMaxPercent;
        private System.Windows.Forms.CheckBox checkBoxCalculateChargeMax;
        private System.Windows.Forms.CheckBox checkBoxStandardLoadValues;
        private System.Windows.Forms.Label labelBatteryModel;
        private System.Windows.Forms.Button buttonSaveDefaults;
        private System.Windows.Forms.Button buttonRestoreDefaults;
        private System.Windows.Forms.Label labelUnitFloatVoltage;
        private System.Windows.Forms.Label labelUnitVoltage1;
        private System.Windows.Forms.Label labelUnitVoltage2;
        private System.Windows.Forms.Label labelUnitVoltage3;
        private System.Windows.Forms.Label labelUnitTime1;
        private System.Windows.Forms.Label labelUnitTime2;
        private System.Windows.Forms.Label labelUnitTime3;
        private System.Windows.Forms.Label labelUnitCycle2;
        private System.Windows.Forms.Label labelUnitCycle3;
        private System.Windows.Forms.Label labelBatteryCapacity;
        private System.Windows.Forms.Button buttonHelp;
        private System.Windows.Forms.Panel panelVoltageHeader;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLaderegelung));
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.buttonHelp = new System.Windows.Forms.Button();
            this.buttonSaveDefaults = new System.Windows.Forms.Button();
            this.buttonRestoreDefaults = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOk = new System.Windows.Forms.Button();
            this.tableLayoutPanelParameters = new System.Windows.Forms.TableLayoutPanel();
            this.checkBoxCalculateChargeMax = new System.Windows.Forms.CheckBox();
            this.numericChargeVoltage3 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelChargeVoltage3 = new System.Windows.Forms.Label();
            this.labelChargeVoltage2 = new System.Windows.Forms.Label();
            this.numericChargeVoltage2 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numericFloatVoltage = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numericChargeVoltage1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelChargeVoltage1 = new System.Windows.Forms.Label();
            this.labelFloatVoltage = new System.Windows.Forms.Label();
            this.checkBoxStandardLoadValues = new System.Windows.Forms.CheckBox();
            this.labelBatteryModel = new System.Windows.Forms.Label();
            this.labelCycleHeader = new System.Windows.Forms.Label();
            this.numericCycle2 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numericCycle3 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelTimeHeader = new System.Windows.Forms.Label();
            this.numericChargeTime1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numericChargeTime2 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numericChargeTime3 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelUnitFloatVoltage = new System.Windows.Forms.Label();
            this.labelUnitVoltage1 = new System.Windows.Forms.Label();
            this.labelUnitVoltage2 = new System.Windows.Forms.Label();
            this.labelUnitVoltage3 = new System.Windows.Forms.Label();
            this.labelUnitTime1 = new System.Windows.Forms.Label();
            this.labelUnitTime2 = new System.Windows.Forms.Label();
            this.labelUnitTime3 = new System.Windows.Forms.Label();
            this.labelUnitCycle2 = new System.Windows.Forms.Label();
            this.labelUnitCycle3 = new System.Windows.Forms.Label();
            this.numericChargeMaxPercent = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelChargeMaxPercent = new System.Windows.Forms.Label();
            this.labelBatteryCapacity = new System.Windows.Forms.Label();
            this.panelVoltageHeader = new System.Windows.Forms.Panel();
            this.labelVoltageHeader = new System.Windows.Forms.Label();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.tableLayoutPanelParameters.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeVoltage3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeVoltage2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericFloatVoltage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeVoltage1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericCycle2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericCycle3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeTime1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeTime2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeTime3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeMaxPercent)).BeginInit();
            this.panelVoltageHeader.SuspendLayout();
            this.SuspendLayout();
            //
            // tableLayoutPanelMain
            //
            this.tableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 0);
            this.tableLayoutPanelMain.Controls.Add(this.tableLayoutPanelParameters, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            //
            // panelButtons
            //
            this.panelButtons.Controls.Add(this.buttonHelp);
            this.panelButtons.Controls.Add(this.buttonSaveDefaults);
            this.panelButtons.Controls.Add(this.buttonRestoreDefaults);
            this.panelButtons.Controls.Add(this.buttonCancel);
            this.panelButtons.Controls.Add(this.buttonOk);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            //
            // buttonHelp
            //
            resources.ApplyResources(this.buttonHelp, "buttonHelp");
            this.buttonHelp.Image = Images.help;
            this.buttonHelp.Name = "buttonHelp";
            this.buttonHelp.UseVisualStyleBackColor = true;
            this.buttonHelp.Click += new System.EventHandler(this.FormLaderegelung_HelpRequested);
            //
            // buttonSaveDefaults
            //
            resources.ApplyResources(this.buttonSaveDefaults, "buttonSaveDefaults");
            this.buttonSaveDefaults.Name = "buttonSaveDefaults";
            this.buttonSaveDefaults.UseVisualStyleBackColor = true;
            this.buttonSaveDefaults.Click += new System.EventHandler(this.buttonSaveDefaults_Click);
            //
            // buttonRestoreDefaults
            //
            resources.ApplyResources(this.buttonRestoreDefaults, "buttonRestoreDefaults");
            this.buttonRestoreDefaults.Name = "buttonRestoreDefaults";
            this.buttonRestoreDefaults.UseVisualStyleBackColor = true;
            this.buttonRestoreDefaults.Click += new System.EventHandler(this.buttonRestoreDefaults_Click);
            //
            // buttonCancel
            //
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            //
            // buttonOk
            //
            resources.ApplyResources(this.buttonOk, "buttonOk");
            this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.UseVisualStyleBackColor = true;
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            //
            // tableLayoutPanelParameters
            //
            resources.ApplyResources(this.tableLayoutPanelParameters, "tableLayoutPanelParameters");
            this.tableLayoutPanelParameters.Controls.Add(this.checkBoxCalculateChargeMax, 0, 0);
            this.tableLayoutPanelParameters.Controls.Add(this.numericChargeVoltage3, 1, 8);
            this.tableLayoutPanelParameters.Controls.Add(this.labelChargeVoltage3, 0, 8);
            this.tableLayoutPanelParameters.Controls.Add(this.labelChargeVoltage2, 0, 7);
            this.tableLayoutPanelParameters.Controls.Add(this.numericChargeVoltage2, 1, 7);
            this.tableLayoutPanelParameters.Controls.Add(this.numericFloatVoltage, 1, 5);
            this.tableLayoutPanelParameters.Controls.Add(this.numericChargeVoltage1, 1, 6);
            this.tableLayoutPanelParameters.Controls.Add(this.labelChargeVoltage1, 0, 6);
            this.tableLayoutPanelParameters.Controls.Add(this.labelFloatVoltage, 0, 5);
            this.tableLayoutPanelParameters.Controls.Add(this.checkBoxStandardLoadValues, 0, 2);
            this.tableLayoutPanelParameters.Controls.Add(this.labelBatteryModel, 0, 3);
            this.tableLayoutPanelParameters.Controls.Add(this.labelCycleHeader, 5, 4);
            this.tableLayoutPanelParameters.Controls.Add(this.numericCycle2, 5, 7);
            this.tableLayoutPanelParameters.Controls.Add(this.numericCycle3, 5, 8);
            this.tableLayoutPanelParameters.Controls.Add(this.labelTimeHeader, 3, 4);
            this.tableLayoutPanelParameters.Controls.Add(this.numericChargeTime1, 3, 6);
            this.tableLayoutPanelParameters.Controls.Add(this.numericChargeTime2, 3, 7);
            this.tableLayoutPanelParameters.Controls.Add(this.numericChargeTime3, 3, 8);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitFloatVoltage, 2, 5);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitVoltage1, 2, 6);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitVoltage2, 2, 7);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitVoltage3, 2, 8);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitTime1, 4, 6);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitTime2, 4, 7);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitTime3, 4, 8);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitCycle2, 6, 7);
            this.tableLayoutPanelParameters.Controls.Add(this.labelUnitCycle3, 6, 8);
            this.tableLayoutPanelParameters.Controls.Add(this.numericChargeMaxPercent, 1, 1);
            this.tableLayoutPanelParameters.Controls.Add(this.labelChargeMaxPercent, 0, 1);
            this.tableLayoutPanelParameters.Controls.Add(this.labelBatteryCapacity, 2, 1);
            this.tableLayoutPanelParameters.Controls.Add(this.panelVoltageHeader, 1, 4);
            this.tableLayoutPanelParameters.Name = "tableLayoutPanelParameters";
            //
            // checkBoxCalculateChargeMax
            //
            resources.ApplyResources(this.checkBoxCalculateChargeMax, "checkBoxCalculateChargeMax");
            this.tableLayoutPanelParameters.SetColumnSpan(this.checkBoxCalculateChargeMax, 6);
            this.checkBoxCalculateChargeMax.Name = "checkBoxCalculateChargeMax";
            this.checkBoxCalculateChargeMax.UseVisualStyleBackColor = true;
            this.checkBoxCalculateChargeMax.CheckedChanged += new System.EventHandler(this.checkBoxCalculateChargeMax_CheckedChanged);
            //
            // numericChargeVoltage3
            //
            resources.ApplyResources(this.numericChargeVoltage3, "numericChargeVoltage3");
            this.numericChargeVoltage3.Name = "numericChargeVoltage3";
            this.numericChargeVoltage3.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            //
            // labelChargeVoltage3
            //
            resources.ApplyResources(this.labelChargeVoltage3, "labelChargeVoltage3");
            this.labelChargeVoltage3.Name = "labelChargeVoltage3";
            //
            // labelChargeVoltage2
            //
            resources.ApplyResources(this.labelChargeVoltage2, "labelChargeVoltage2");
            this.labelChargeVoltage2.Name = "labelChargeVoltage2";
            //
            // numericChargeVoltage2
            //
            resources.ApplyResources(this.numericChargeVoltage2, "numericChargeVoltage2");
            this.numericChargeVoltage2.Name = "numericChargeVoltage2";
            this.numericChargeVoltage2.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            //
            // numericFloatVoltage
            //
            resources.ApplyResources(this.numericFloatVoltage, "numericFloatVoltage");
            this.numericFloatVoltage.Name = "numericFloatVoltage";
            this.numericFloatVoltage.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            //
            // numericChargeVoltage1
            //
            resources.ApplyResources(this.numericChargeVoltage1, "numericChargeVoltage1");
            this.numericChargeVoltage1.Name = "numericChargeVoltage1";
            this.numericChargeVoltage1.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            //
            // labelChargeVoltage1
            //
            resources.ApplyResources(this.labelChargeVoltage1, "labelChargeVoltage1");
            this.labelChargeVoltage1.Name = "labelChargeVoltage1";
            //
            // labelFloatVoltage
            //
            resources.ApplyResources(this.labelFloatVoltage, "labelFloatVoltage");
            this.labelFloatVoltage.Name = "labelFloatVoltage";
            //
            // checkBoxStandardLoadValues
            //
            resources.ApplyResources(this.checkBoxStandardLoadValues, "checkBoxStandardLoadValues");
            this.tableLayoutPanelParameters.SetColumnSpan(this.checkBoxStandardLoadValues, 4);
            this.checkBoxStandardLoadValues.Name = "checkBoxStandardLoadValues";
            this.checkBoxStandardLoadValues.UseVisualStyleBackColor = true;
            this.checkBoxStandardLoadValues.CheckedChanged += new System.EventHandler(this.checkBoxStandardLoadValues_CheckedChanged);
            //
            // labelBatteryModel
            //
            resources.ApplyResources(this.labelBatteryModel, "labelBatteryModel");
            this.tableLayoutPanelParameters.SetColumnSpan(this.labelBatteryModel, 7);
            this.labelBatteryModel.Name = "labelBatteryModel";
            //
            // labelCycleHeader
            //
            resources.ApplyResources(this.labelCycleHeader, "labelCycleHeader");
            this.labelCycleHeader.Name = "labelCycleHeader";
            //
            // numericCycle2
            //
            resources.ApplyResources(this.numericCycle2, "numericCycle2");
            this.numericCycle2.Name = "numericCycle2";
            //
            // numericCycle3
            //
            resources.ApplyResources(this.numericCycle3, "numericCycle3");
            this.numericCycle3.Name = "numericCycle3";
            //
            // labelTimeHeader
            //
            resources.ApplyResources(this.labelTimeHeader, "labelTimeHeader");
            this.labelTimeHeader.Name = "labelTimeHeader";
            //
            // numericChargeTime1
            //
            resources.ApplyResources(this.numericChargeTime1, "numericChargeTime1");
            this.numericChargeTime1.Name = "numericChargeTime1";
            //
            // numericChargeTime2
            //
            resources.ApplyResources(this.numericChargeTime2, "numericChargeTime2");
            this.numericChargeTime2.Name = "numericChargeTime2";
            //
            // numericChargeTime3
            //
            resources.ApplyResources(this.numericChargeTime3, "numericChargeTime3");
            this.numericChargeTime3.Name = "numericChargeTime3";
            //
            // labelUnitFloatVoltage
            //
            resources.ApplyResources(this.labelUnitFloatVoltage, "labelUnitFloatVoltage");
            this.labelUnitFloatVoltage.Name = "labelUnitFloatVoltage";
            //
            // labelUnitVoltage1
            //
            resources.ApplyResources(this.labelUnitVoltage1, "labelUnitVoltage1");
            this.labelUnitVoltage1.Name = "labelUnitVoltage1";
            //
            // labelUnitVoltage2
            //
            resources.ApplyResources(this.labelUnitVoltage2, "labelUnitVoltage2");
            this.labelUnitVoltage2.Name = "labelUnitVoltage2";
            //
            // labelUnitVoltage3
            //
            resources.ApplyResources(this.labelUnitVoltage3, "labelUnitVoltage3");
            this.labelUnitVoltage3.Name = "labelUnitVoltage3";
            //
            // labelUnitTime1
            //
            resources.ApplyResources(this.labelUnitTime1, "labelUnitTime1");
            this.labelUnitTime1.Name = "labelUnitTime1";
            //
            // labelUnitTime2
            //
            resources.ApplyResources(this.labelUnitTime2, "labelUnitTime2");
            this.labelUnitTime2.Name = "labelUnitTime2";
            //
            // labelUnitTime3
            //
            resources.ApplyResources(this.labelUnitTime3, "labelUnitTime3");
            this.labelUnitTime3.Name = "labelUnitTime3";
            //
            // labelUnitCycle2
            //
            resources.ApplyResources(this.labelUnitCycle2, "labelUnitCycle2");
            this.labelUnitCycle2.Name = "labelUnitCycle2";
            //
            // labelUnitCycle3
            //
            resources.ApplyResources(this.labelUnitCycle3, "labelUnitCycle3");
            this.labelUnitCycle3.Name = "labelUnitCycle3";
            //
            // numericChargeMaxPercent
            //
            resources.ApplyResources(this.numericChargeMaxPercent, "numericChargeMaxPercent");
            this.numericChargeMaxPercent.MaxValue = 1000;
            this.numericChargeMaxPercent.MinValue = 0;
            this.numericChargeMaxPercent.Name = "numericChargeMaxPercent";
            this.numericChargeMaxPercent.ValueChanged += new System.EventHandler(this.numericChargeMaxPercent_ValueChanged);
            //
            // labelChargeMaxPercent
            //
            resources.ApplyResources(this.labelChargeMaxPercent, "labelChargeMaxPercent");
            this.labelChargeMaxPercent.Name = "labelChargeMaxPercent";
            //
            // labelBatteryCapacity
            //
            resources.ApplyResources(this.labelBatteryCapacity, "labelBatteryCapacity");
            this.tableLayoutPanelParameters.SetColumnSpan(this.labelBatteryCapacity, 3);
            this.labelBatteryCapacity.Name = "labelBatteryCapacity";
            //
            // panelVoltageHeader
            //
            this.tableLayoutPanelParameters.SetColumnSpan(this.panelVoltageHeader, 2);
            this.panelVoltageHeader.Controls.Add(this.labelVoltageHeader);
            resources.ApplyResources(this.panelVoltageHeader, "panelVoltageHeader");
            this.panelVoltageHeader.Name = "panelVoltageHeader";
            //
            // labelVoltageHeader
            //
            resources.ApplyResources(this.labelVoltageHeader, "labelVoltageHeader");
            this.labelVoltageHeader.Name = "labelVoltageHeader";
            //
            // FormLaderegelung
            //
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormLaderegelung";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.EhelpRequested);
            this.Leave += new System.EventHandler(this.buttonCancel_Click);
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.tableLayoutPanelParameters.ResumeLayout(false);
            this.tableLayoutPanelParameters.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeVoltage3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeVoltage2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericFloatVoltage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeVoltage1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericCycle2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericCycle3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeTime1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeTime2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeTime3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericChargeMaxPercent)).EndInit();
            this.panelVoltageHeader.ResumeLayout(false);
            this.panelVoltageHeader.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
