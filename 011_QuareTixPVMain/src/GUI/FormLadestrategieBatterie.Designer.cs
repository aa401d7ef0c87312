namespace QuareTix.PV.Main.GUI
{
    partial class FormLadestrategieBatterie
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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLadestrategieBatterie));
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.buttonHelp = new System.Windows.Forms.Button();
            this.buttonDefaults = new System.Windows.Forms.Button();
            this.buttonSystemDefaults = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOk = new System.Windows.Forms.Button();
            this.panelContent = new System.Windows.Forms.Panel();
            this.tableLayoutPanelContent = new System.Windows.Forms.TableLayoutPanel();
            this.pictureBoxDiagram = new System.Windows.Forms.PictureBox();
            this.tableLayoutPanelValues = new System.Windows.Forms.TableLayoutPanel();
            this.panelColorEqualisation = new System.Windows.Forms.Panel();
            this.panelColorBoost = new System.Windows.Forms.Panel();
            this.numSocMin = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numSocBoostEnd = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numSocBoostStart = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numBoostDuration = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numSocFloatStart = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numSocFullEnd = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numSocEqualEnd = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numDurationFull = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numCycleFull = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numDurationEqualisation = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.numCycleEqualisation = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelEqualisation = new System.Windows.Forms.Label();
            this.labelFull = new System.Windows.Forms.Label();
            this.labelFloat = new System.Windows.Forms.Label();
            this.labelBoost = new System.Windows.Forms.Label();
            this.labelMin = new System.Windows.Forms.Label();
            this.labelHeaderStart = new System.Windows.Forms.Label();
            this.labelHeaderEnd = new System.Windows.Forms.Label();
            this.labelHeaderDuration = new System.Windows.Forms.Label();
            this.labelHeaderCycle = new System.Windows.Forms.Label();
            this.panelSeparator = new System.Windows.Forms.Panel();
            this.labelSocBoostStartValue = new System.Windows.Forms.Label();
            this.labelSocBoostEndValue = new System.Windows.Forms.Label();
            this.labelSocFullEndValue = new System.Windows.Forms.Label();
            this.panelColorMin = new System.Windows.Forms.Panel();
            this.panelColorFull = new System.Windows.Forms.Panel();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.panelContent.SuspendLayout();
            this.tableLayoutPanelContent.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDiagram)).BeginInit();
            this.tableLayoutPanelValues.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numSocMin)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocBoostEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocBoostStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numBoostDuration)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocFloatStart)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocFullEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocEqualEnd)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numDurationFull)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCycleFull)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numDurationEqualisation)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCycleEqualisation)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 1);
            this.tableLayoutPanelMain.Controls.Add(this.panelContent, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // panelButtons
            // 
            this.tableLayoutPanelMain.SetColumnSpan(this.panelButtons, 3);
            this.panelButtons.Controls.Add(this.buttonHelp);
            this.panelButtons.Controls.Add(this.buttonDefaults);
            this.panelButtons.Controls.Add(this.buttonSystemDefaults);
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
            this.buttonHelp.TabStop = false;
            this.buttonHelp.UseVisualStyleBackColor = true;
            this.buttonHelp.Click += new System.EventHandler(this.buttonHelp_Click);
            // 
            // buttonDefaults
            // 
            resources.ApplyResources(this.buttonDefaults, "buttonDefaults");
            this.buttonDefaults.Name = "buttonDefaults";
            this.buttonDefaults.UseVisualStyleBackColor = true;
            this.buttonDefaults.Click += new System.EventHandler(this.buttonDefaults_Click);
            // 
            // buttonSystemDefaults
            // 
            resources.ApplyResources(this.buttonSystemDefaults, "buttonSystemDefaults");
            this.buttonSystemDefaults.Name = "buttonSystemDefaults";
            this.buttonSystemDefaults.UseVisualStyleBackColor = true;
            this.buttonSystemDefaults.Click += new System.EventHandler(this.buttonSystemDefaults_Click);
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
            // panelContent
            // 
            this.panelContent.BackColor = System.Drawing.Color.FromArgb(240, 246, 254);
            this.tableLayoutPanelMain.SetColumnSpan(this.panelContent, 3);
            this.panelContent.Controls.Add(this.tableLayoutPanelContent);
            resources.ApplyResources(this.panelContent, "panelContent");
            this.panelContent.Name = "panelContent";
            // 
            // tableLayoutPanelContent
            // 
            resources.ApplyResources(this.tableLayoutPanelContent, "tableLayoutPanelContent");
            this.tableLayoutPanelContent.Controls.Add(this.pictureBoxDiagram, 1, 1);
            this.tableLayoutPanelContent.Controls.Add(this.tableLayoutPanelValues, 3, 1);
            this.tableLayoutPanelContent.Name = "tableLayoutPanelContent";
            // 
            // pictureBoxDiagram
            // 
            resources.ApplyResources(this.pictureBoxDiagram, "pictureBoxDiagram");
            this.pictureBoxDiagram.Name = "pictureBoxDiagram";
            this.pictureBoxDiagram.TabStop = false;
            // 
            // tableLayoutPanelValues
            // 
            resources.ApplyResources(this.tableLayoutPanelValues, "tableLayoutPanelValues");
            this.tableLayoutPanelValues.Controls.Add(this.panelColorEqualisation, 0, 2);
            this.tableLayoutPanelValues.Controls.Add(this.panelColorBoost, 0, 5);
            this.tableLayoutPanelValues.Controls.Add(this.numSocMin, 3, 6);
            this.tableLayoutPanelValues.Controls.Add(this.numSocBoostEnd, 4, 5);
            this.tableLayoutPanelValues.Controls.Add(this.numSocBoostStart, 4, 6);
            this.tableLayoutPanelValues.Controls.Add(this.numBoostDuration, 5, 5);
            this.tableLayoutPanelValues.Controls.Add(this.numSocFloatStart, 3, 4);
            this.tableLayoutPanelValues.Controls.Add(this.numSocFullEnd, 4, 3);
            this.tableLayoutPanelValues.Controls.Add(this.numSocEqualEnd, 4, 2);
            this.tableLayoutPanelValues.Controls.Add(this.numDurationFull, 5, 3);
            this.tableLayoutPanelValues.Controls.Add(this.numCycleFull, 6, 3);
            this.tableLayoutPanelValues.Controls.Add(this.numDurationEqualisation, 5, 2);
            this.tableLayoutPanelValues.Controls.Add(this.numCycleEqualisation, 6, 2);
            this.tableLayoutPanelValues.Controls.Add(this.labelEqualisation, 2, 2);
            this.tableLayoutPanelValues.Controls.Add(this.labelFull, 2, 3);
            this.tableLayoutPanelValues.Controls.Add(this.labelFloat, 2, 4);
            this.tableLayoutPanelValues.Controls.Add(this.labelBoost, 2, 5);
            this.tableLayoutPanelValues.Controls.Add(this.labelMin, 2, 6);
            this.tableLayoutPanelValues.Controls.Add(this.labelHeaderStart, 3, 0);
            this.tableLayoutPanelValues.Controls.Add(this.labelHeaderEnd, 4, 0);
            this.tableLayoutPanelValues.Controls.Add(this.labelHeaderDuration, 5, 0);
            this.tableLayoutPanelValues.Controls.Add(this.labelHeaderCycle, 6, 0);
            this.tableLayoutPanelValues.Controls.Add(this.panelSeparator, 0, 1);
            this.tableLayoutPanelValues.Controls.Add(this.labelSocBoostStartValue, 3, 5);
            this.tableLayoutPanelValues.Controls.Add(this.labelSocBoostEndValue, 3, 3);
            this.tableLayoutPanelValues.Controls.Add(this.labelSocFullEndValue, 3, 2);
            this.tableLayoutPanelValues.Controls.Add(this.panelColorMin, 0, 6);
            this.tableLayoutPanelValues.Controls.Add(this.panelColorFull, 0, 3);
            this.tableLayoutPanelValues.Name = "tableLayoutPanelValues";
            // 
            // panelColorEqualisation
            // 
            this.panelColorEqualisation.BackColor = System.Drawing.Color.FromArgb(169, 234, 163);
            resources.ApplyResources(this.panelColorEqualisation, "panelColorEqualisation");
            this.panelColorEqualisation.Name = "panelColorEqualisation";
            // 
            // panelColorBoost
            // 
            this.panelColorBoost.BackColor = System.Drawing.Color.FromArgb(250, 242, 95);
            resources.ApplyResources(this.panelColorBoost, "panelColorBoost");
            this.panelColorBoost.Name = "panelColorBoost";
            // 
            // numSocMin
            // 
            resources.ApplyResources(this.numSocMin, "numSocMin");
            this.numSocMin.MaxValue = 100D;
            this.numSocMin.MinValue = 0;
            this.numSocMin.Name = "numSocMin";
            this.numSocMin.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numSocMin.PromptChar = ' ';
            this.numSocMin.Value = 20D;
            this.numSocMin.AfterExitEditMode += new System.EventHandler(this.numSocMin_AfterExitEditMode);
            // 
            // numSocBoostEnd
            // 
            resources.ApplyResources(this.numSocBoostEnd, "numSocBoostEnd");
            this.numSocBoostEnd.MaxValue = 100D;
            this.numSocBoostEnd.MinValue = 0;
            this.numSocBoostEnd.Name = "numSocBoostEnd";
            this.numSocBoostEnd.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numSocBoostEnd.PromptChar = ' ';
            this.numSocBoostEnd.Value = 90D;
            this.numSocBoostEnd.ValueChanged += new System.EventHandler(this.numSocBoostEnd_ValueChanged);
            this.numSocBoostEnd.AfterExitEditMode += new System.EventHandler(this.numSocBoostEnd_AfterExitEditMode);
            // 
            // numSocBoostStart
            // 
            resources.ApplyResources(this.numSocBoostStart, "numSocBoostStart");
            this.numSocBoostStart.MaxValue = 100D;
            this.numSocBoostStart.MinValue = 0;
            this.numSocBoostStart.Name = "numSocBoostStart";
            this.numSocBoostStart.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numSocBoostStart.PromptChar = ' ';
            this.numSocBoostStart.Value = 80D;
            this.numSocBoostStart.ValueChanged += new System.EventHandler(this.numSocBoostStart_ValueChanged);
            this.numSocBoostStart.AfterExitEditMode += new System.EventHandler(this.numSocBoostStart_AfterExitEditMode);
            // 
            // numBoostDuration
            // 
            resources.ApplyResources(this.numBoostDuration, "numBoostDuration");
            this.numBoostDuration.MaxValue = 10;
            this.numBoostDuration.MinValue = 0;
            this.numBoostDuration.Name = "numBoostDuration";
            this.numBoostDuration.PromptChar = ' ';
            this.numBoostDuration.Value = 2;
            // 
            // numSocFloatStart
            // 
            resources.ApplyResources(this.numSocFloatStart, "numSocFloatStart");
            this.numSocFloatStart.MaxValue = 100D;
            this.numSocFloatStart.MinValue = 0;
            this.numSocFloatStart.Name = "numSocFloatStart";
            this.numSocFloatStart.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numSocFloatStart.PromptChar = ' ';
            this.numSocFloatStart.Value = 96D;
            this.numSocFloatStart.AfterExitEditMode += new System.EventHandler(this.numSocFloatStart_AfterExitEditMode);
            // 
            // numSocFullEnd
            // 
            resources.ApplyResources(this.numSocFullEnd, "numSocFullEnd");
            this.numSocFullEnd.MaxValue = 100D;
            this.numSocFullEnd.MinValue = 0;
            this.numSocFullEnd.Name = "numSocFullEnd";
            this.numSocFullEnd.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numSocFullEnd.PromptChar = ' ';
            this.numSocFullEnd.Value = 97D;
            this.numSocFullEnd.ValueChanged += new System.EventHandler(this.numSocFullEnd_ValueChanged);
            this.numSocFullEnd.AfterExitEditMode += new System.EventHandler(this.numSocFullEnd_AfterExitEditMode);
            // 
            // numSocEqualEnd
            // 
            resources.ApplyResources(this.numSocEqualEnd, "numSocEqualEnd");
            this.numSocEqualEnd.MaxValue = 100D;
            this.numSocEqualEnd.MinValue = 0;
            this.numSocEqualEnd.Name = "numSocEqualEnd";
            this.numSocEqualEnd.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numSocEqualEnd.PromptChar = ' ';
            this.numSocEqualEnd.Value = 100D;
            this.numSocEqualEnd.AfterExitEditMode += new System.EventHandler(this.numSocEqualEnd_AfterExitEditMode);
            // 
            // numDurationFull
            // 
            resources.ApplyResources(this.numDurationFull, "numDurationFull");
            this.numDurationFull.MaxValue = 20;
            this.numDurationFull.MinValue = 0;
            this.numDurationFull.Name = "numDurationFull";
            this.numDurationFull.PromptChar = ' ';
            this.numDurationFull.Value = 5;
            // 
            // numCycleFull
            // 
            resources.ApplyResources(this.numCycleFull, "numCycleFull");
            this.numCycleFull.MaxValue = 365;
            this.numCycleFull.MinValue = 0;
            this.numCycleFull.Name = "numCycleFull";
            this.numCycleFull.PromptChar = ' ';
            this.numCycleFull.Value = 14;
            // 
            // numDurationEqualisation
            // 
            resources.ApplyResources(this.numDurationEqualisation, "numDurationEqualisation");
            this.numDurationEqualisation.MaxValue = 24;
            this.numDurationEqualisation.MinValue = 0;
            this.numDurationEqualisation.Name = "numDurationEqualisation";
            this.numDurationEqualisation.PromptChar = ' ';
            this.numDurationEqualisation.Value = 10;
            // 
            // numCycleEqualisation
            // 
            resources.ApplyResources(this.numCycleEqualisation, "numCycleEqualisation");
            this.numCycleEqualisation.MaxValue = 365;
            this.numCycleEqualisation.MinValue = 0;
            this.numCycleEqualisation.Name = "numCycleEqualisation";
            this.numCycleEqualisation.PromptChar = ' ';
            this.numCycleEqualisation.Value = 180;
            // 
            // labelEqualisation
            // 
            resources.ApplyResources(this.labelEqualisation, "labelEqualisation");
            this.labelEqualisation.Name = "labelEqualisation";
            // 
            // labelFull
            // 
            resources.ApplyResources(this.labelFull, "labelFull");
            this.labelFull.Name = "labelFull";
            // 
            // labelFloat
            // 
            resources.ApplyResources(this.labelFloat, "labelFloat");
            this.labelFloat.Name = "labelFloat";
            // 
            // labelBoost
            // 
            resources.ApplyResources(this.labelBoost, "labelBoost");
            this.labelBoost.Name = "labelBoost";
            // 
            // labelMin
            // 
            resources.ApplyResources(this.labelMin, "labelMin");
            this.labelMin.Name = "labelMin";
            // 
            // labelHeaderStart
            // 
            resources.ApplyResources(this.labelHeaderStart, "labelHeaderStart");
            this.labelHeaderStart.Name = "labelHeaderStart";
            // 
            // labelHeaderEnd
            // 
            resources.ApplyResources(this.labelHeaderEnd, "labelHeaderEnd");
            this.labelHeaderEnd.Name = "labelHeaderEnd";
            // 
            // labelHeaderDuration
            // 
            resources.ApplyResources(this.labelHeaderDuration, "labelHeaderDuration");
            this.labelHeaderDuration.Name = "labelHeaderDuration";
            // 
            // labelHeaderCycle
            // 
            resources.ApplyResources(this.labelHeaderCycle, "labelHeaderCycle");
            this.labelHeaderCycle.Name = "labelHeaderCycle";
            // 
            // panelSeparator
            // 
            this.panelSeparator.BackColor = System.Drawing.SystemColors.ControlDarkDark;
            this.tableLayoutPanelValues.SetColumnSpan(this.panelSeparator, 7);
            resources.ApplyResources(this.panelSeparator, "panelSeparator");
            this.panelSeparator.Name = "panelSeparator";
            // 
            // labelSocBoostStartValue
            // 
            resources.ApplyResources(this.labelSocBoostStartValue, "labelSocBoostStartValue");
            this.labelSocBoostStartValue.Name = "labelSocBoostStartValue";
            // 
            // labelSocBoostEndValue
            // 
            resources.ApplyResources(this.labelSocBoostEndValue, "labelSocBoostEndValue");
            this.labelSocBoostEndValue.Name = "labelSocBoostEndValue";
            // 
            // labelSocFullEndValue
            // 
            resources.ApplyResources(this.labelSocFullEndValue, "labelSocFullEndValue");
            this.labelSocFullEndValue.Name = "labelSocFullEndValue";
            // 
            // panelColorMin
            // 
            this.panelColorMin.BackColor = System.Drawing.Color.FromArgb(255, 201, 105);
            resources.ApplyResources(this.panelColorMin, "panelColorMin");
            this.panelColorMin.Name = "panelColorMin";
            // 
            // panelColorFull
            // 
            this.panelColorFull.BackColor = System.Drawing.Color.FromArgb(200, 247, 128);
            resources.ApplyResources(this.panelColorFull, "panelColorFull");
            this.panelColorFull.Name = "panelColorFull";
            // 
            // FormLadestrategieBatterie
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormLadestrategieBatterie";
            this.ShowIcon = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormLadestrategieBatterie_HelpRequested);
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.panelContent.ResumeLayout(false);
            this.tableLayoutPanelContent.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDiagram)).EndInit();
            this.tableLayoutPanelValues.ResumeLayout(false);
            this.tableLayoutPanelValues.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numSocMin)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocBoostEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocBoostStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numBoostDuration)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocFloatStart)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocFullEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSocEqualEnd)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numDurationFull)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCycleFull)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numDurationEqualisation)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numCycleEqualisation)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button buttonDefaults;
        private System.Windows.Forms.Button buttonSystemDefaults;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonOk;
        private System.Windows.Forms.Panel panelContent;
        private System.Windows.Forms.Button buttonHelp;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelContent;
        private System.Windows.Forms.PictureBox pictureBoxDiagram;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelValues;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numSocMin;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numSocBoostStart;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numSocBoostEnd;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numBoostDuration;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numSocFloatStart;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numSocFullEnd;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numDurationFull;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numCycleFull;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numSocEqualEnd;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numDurationEqualisation;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numCycleEqualisation;
        private System.Windows.Forms.Label labelEqualisation;
        private System.Windows.Forms.Label labelFull;
        private System.Windows.Forms.Label labelFloat;
        private System.Windows.Forms.Label labelBoost;
        private System.Windows.Forms.Label labelMin;
        private System.Windows.Forms.Label labelHeaderStart;
        private System.Windows.Forms.Label labelHeaderEnd;
        private System.Windows.Forms.Label labelHeaderDuration;
        private System.Windows.Forms.Label labelHeaderCycle;
        private System.Windows.Forms.Panel panelSeparator;
        private System.Windows.Forms.Label labelSocBoostStartValue;
        private System.Windows.Forms.Label labelSocBoostEndValue;
        private System.Windows.Forms.Label labelSocFullEndValue;
        private System.Windows.Forms.Panel panelColorEqualisation;
        private System.Windows.Forms.Panel panelColorBoost;
        private System.Windows.Forms.Panel panelColorMin;
        private System.Windows.Forms.Panel panelColorFull;
    }
}
