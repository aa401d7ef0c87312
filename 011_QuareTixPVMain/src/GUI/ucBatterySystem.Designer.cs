namespace QuareTix.PV.Main.GUI
{
    partial class ucBatterySystem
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucBatterySystem));
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton3 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton4 = new System.Windows.Forms.ToolStripButton();
            this.tableLayoutMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelSummary = new System.Windows.Forms.Panel();
            this.lblBatEnergyVal = new System.Windows.Forms.Label();
            this.lblBatSummary = new System.Windows.Forms.Label();
            this.lblBatSummaryHeader = new System.Windows.Forms.Label();
            this.lablBatEnergyHeader = new System.Windows.Forms.Label();
            this.groupBoxDbSelection = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutDbSelection = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayPnlDbFastSelection = new System.Windows.Forms.Panel();
            this.panelSaveButtons = new System.Windows.Forms.Panel();
            this.btnSaveAs = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.groupBoxParameters = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutParameters = new System.Windows.Forms.TableLayoutPanel();
            this.linkDoWirkungsgradFormular = new System.Windows.Forms.LinkLabel();
            this.linkChargeStrategyParameters = new System.Windows.Forms.LinkLabel();
            this.lblNominalPowerBayteryWR = new System.Windows.Forms.Label();
            this.udeNominalPowerBayteryWR = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblNominalPowerUnit = new System.Windows.Forms.Label();
            this.lblMaxCharge = new System.Windows.Forms.Label();
            this.udeMaxCharge = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblMaxChargeUnit = new System.Windows.Forms.Label();
            this.lblMaxDischarge = new System.Windows.Forms.Label();
            this.udeMaxDischarge = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblMaxDischargeUnit = new System.Windows.Forms.Label();
            this.lblMinSOC = new System.Windows.Forms.Label();
            this.lblMaxSOC = new System.Windows.Forms.Label();
            this.lblMinSOCValue = new System.Windows.Forms.Label();
            this.lblMaxSOCValue = new System.Windows.Forms.Label();
            this.groupBoxBattery = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutDatenblattAndConnection = new System.Windows.Forms.TableLayoutPanel();
            this.panelBatteryInfo = new System.Windows.Forms.Panel();
            this.lblBatVoltage = new System.Windows.Forms.Label();
            this.lblBatType = new System.Windows.Forms.Label();
            this.picShowBatteryDetails = new System.Windows.Forms.PictureBox();
            this.lblCx = new System.Windows.Forms.Label();
            this.lblCxCaption = new System.Windows.Forms.Label();
            this.lblBatteryVoltage = new System.Windows.Forms.Label();
            this.udeBatteryVoltage = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.lblBatteryVoltageUnit = new System.Windows.Forms.Label();
            this.picBtnEditBatterie = new System.Windows.Forms.Button();
            this.lblBatDescriptionCaption = new System.Windows.Forms.Label();
            this.lblBatDescription = new System.Windows.Forms.Label();
            this.lblParallelBatteryCount = new System.Windows.Forms.Label();
            this.udeParallelBatteryCount = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tableLayoutMain.SuspendLayout();
            this.panelSummary.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxDbSelection)).BeginInit();
            this.groupBoxDbSelection.SuspendLayout();
            this.tableLayoutDbSelection.SuspendLayout();
            this.panelSaveButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxParameters)).BeginInit();
            this.groupBoxParameters.SuspendLayout();
            this.tableLayoutParameters.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udeNominalPowerBayteryWR)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeMaxCharge)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeMaxDischarge)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxBattery)).BeginInit();
            this.groupBoxBattery.SuspendLayout();
            this.tableLayoutDatenblattAndConnection.SuspendLayout();
            this.panelBatteryInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picShowBatteryDetails)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeBatteryVoltage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeParallelBatteryCount)).BeginInit();
            this.SuspendLayout();
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // toolStripButton1
            // 
            this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton1, "toolStripButton1");
            this.toolStripButton1.Name = "toolStripButton1";
            // 
            // toolStripButton2
            // 
            this.toolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton2, "toolStripButton2");
            this.toolStripButton2.Name = "toolStripButton2";
            // 
            // toolStripButton3
            // 
            this.toolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton3, "toolStripButton3");
            this.toolStripButton3.Name = "toolStripButton3";
            // 
            // toolStripButton4
            // 
            this.toolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton4, "toolStripButton4");
            this.toolStripButton4.Name = "toolStripButton4";
            // 
            // tableLayoutMain
            // 
            resources.ApplyResources(this.tableLayoutMain, "tableLayoutMain");
            this.tableLayoutMain.Controls.Add(this.panelSummary, 1, 4);
            this.tableLayoutMain.Controls.Add(this.groupBoxDbSelection, 1, 2);
            this.tableLayoutMain.Controls.Add(this.groupBoxParameters, 1, 3);
            this.tableLayoutMain.Controls.Add(this.groupBoxBattery, 2, 3);
            this.tableLayoutMain.Name = "tableLayoutMain";
            this.tableLayoutMain.Resize += new System.EventHandler(this.ucBatterySystems_Resize);
            // 
            // panelSummary
            // 
            this.tableLayoutMain.SetColumnSpan(this.panelSummary, 2);
            this.panelSummary.Controls.Add(this.lblBatEnergyVal);
            this.panelSummary.Controls.Add(this.lblBatSummary);
            this.panelSummary.Controls.Add(this.lblBatSummaryHeader);
            this.panelSummary.Controls.Add(this.lablBatEnergyHeader);
            resources.ApplyResources(this.panelSummary, "panelSummary");
            this.panelSummary.Name = "panelSummary";
            // 
            // lblBatEnergyVal
            // 
            resources.ApplyResources(this.lblBatEnergyVal, "lblBatEnergyVal");
            this.lblBatEnergyVal.Name = "lblBatEnergyVal";
            // 
            // lblBatSummary
            // 
            resources.ApplyResources(this.lblBatSummary, "lblBatSummary");
            this.lblBatSummary.Name = "lblBatSummary";
            // 
            // lblBatSummaryHeader
            // 
            resources.ApplyResources(this.lblBatSummaryHeader, "lblBatSummaryHeader");
            this.lblBatSummaryHeader.Name = "lblBatSummaryHeader";
            // 
            // lablBatEnergyHeader
            // 
            resources.ApplyResources(this.lablBatEnergyHeader, "lablBatEnergyHeader");
            this.lablBatEnergyHeader.Name = "lablBatEnergyHeader";
            // 
            // groupBoxDbSelection
            // 
            this.tableLayoutMain.SetColumnSpan(this.groupBoxDbSelection, 2);
            this.groupBoxDbSelection.Controls.Add(this.tableLayoutDbSelection);
            resources.ApplyResources(this.groupBoxDbSelection, "groupBoxDbSelection");
            this.groupBoxDbSelection.Name = "groupBoxDbSelection";
            // 
            // tableLayoutDbSelection
            // 
            resources.ApplyResources(this.tableLayoutDbSelection, "tableLayoutDbSelection");
            this.tableLayoutDbSelection.Controls.Add(this.flowLayPnlDbFastSelection, 1, 0);
            this.tableLayoutDbSelection.Controls.Add(this.panelSaveButtons, 3, 0);
            this.tableLayoutDbSelection.Name = "tableLayoutDbSelection";
            // 
            // flowLayPnlDbFastSelection
            // 
            resources.ApplyResources(this.flowLayPnlDbFastSelection, "flowLayPnlDbFastSelection");
            this.flowLayPnlDbFastSelection.Name = "flowLayPnlDbFastSelection";
            // 
            // panelSaveButtons
            // 
            this.panelSaveButtons.Controls.Add(this.btnSaveAs);
            this.panelSaveButtons.Controls.Add(this.btnSave);
            resources.ApplyResources(this.panelSaveButtons, "panelSaveButtons");
            this.panelSaveButtons.Name = "panelSaveButtons";
            // 
            // btnSaveAs
            // 
            resources.ApplyResources(this.btnSaveAs, "btnSaveAs");
            this.btnSaveAs.Name = "btnSaveAs";
            this.btnSaveAs.UseVisualStyleBackColor = true;
            this.btnSaveAs.Click += new System.EventHandler(this.btnSaveAs_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // groupBoxParameters
            // 
            this.groupBoxParameters.Controls.Add(this.tableLayoutParameters);
            resources.ApplyResources(this.groupBoxParameters, "groupBoxParameters");
            this.groupBoxParameters.Name = "groupBoxParameters";
            // 
            // tableLayoutParameters
            // 
            resources.ApplyResources(this.tableLayoutParameters, "tableLayoutParameters");
            this.tableLayoutParameters.Controls.Add(this.linkDoWirkungsgradFormular, 1, 3);
            this.tableLayoutParameters.Controls.Add(this.linkChargeStrategyParameters, 1, 6);
            this.tableLayoutParameters.Controls.Add(this.lblNominalPowerBayteryWR, 1, 0);
            this.tableLayoutParameters.Controls.Add(this.udeNominalPowerBayteryWR, 2, 0);
            this.tableLayoutParameters.Controls.Add(this.lblNominalPowerUnit, 3, 0);
            this.tableLayoutParameters.Controls.Add(this.lblMaxCharge, 1, 1);
            this.tableLayoutParameters.Controls.Add(this.udeMaxCharge, 2, 1);
            this.tableLayoutParameters.Controls.Add(this.lblMaxChargeUnit, 3, 1);
            this.tableLayoutParameters.Controls.Add(this.lblMaxDischarge, 1, 2);
            this.tableLayoutParameters.Controls.Add(this.udeMaxDischarge, 2, 2);
            this.tableLayoutParameters.Controls.Add(this.lblMaxDischargeUnit, 3, 2);
            this.tableLayoutParameters.Controls.Add(this.lblMinSOC, 1, 4);
            this.tableLayoutParameters.Controls.Add(this.lblMaxSOC, 1, 5);
            this.tableLayoutParameters.Controls.Add(this.lblMinSOCValue, 2, 4);
            this.tableLayoutParameters.Controls.Add(this.lblMaxSOCValue, 2, 5);
            this.tableLayoutParameters.Name = "tableLayoutParameters";
            // 
            // linkDoWirkungsgradFormular
            // 
            resources.ApplyResources(this.linkDoWirkungsgradFormular, "linkDoWirkungsgradFormular");
            this.tableLayoutParameters.SetColumnSpan(this.linkDoWirkungsgradFormular, 3);
            this.linkDoWirkungsgradFormular.Name = "linkDoWirkungsgradFormular";
            this.linkDoWirkungsgradFormular.TabStop = true;
            this.linkDoWirkungsgradFormular.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkDoWirkungsgradFormular_LinkClicked);
            // 
            // linkChargeStrategyParameters
            // 
            resources.ApplyResources(this.linkChargeStrategyParameters, "linkChargeStrategyParameters");
            this.linkChargeStrategyParameters.Name = "linkChargeStrategyParameters";
            this.linkChargeStrategyParameters.TabStop = true;
            this.linkChargeStrategyParameters.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkChargeStrategyParameters_LinkClicked);
            // 
            // lblNominalPowerBayteryWR
            // 
            resources.ApplyResources(this.lblNominalPowerBayteryWR, "lblNominalPowerBayteryWR");
            this.lblNominalPowerBayteryWR.Name = "lblNominalPowerBayteryWR";
            // 
            // udeNominalPowerBayteryWR
            // 
            resources.ApplyResources(this.udeNominalPowerBayteryWR, "udeNominalPowerBayteryWR");
            this.udeNominalPowerBayteryWR.Name = "udeNominalPowerBayteryWR";
            this.udeNominalPowerBayteryWR.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.udeNominalPowerBayteryWR.PromptChar = ' ';
            this.udeNominalPowerBayteryWR.ValueChanged += new System.EventHandler(this.udeNominalPowerBayteryWR_ValueChanged);
            this.udeNominalPowerBayteryWR.ValidationError += new Infragistics.Win.UltraWinEditors.UltraNumericEditorBase.ValidationErrorEventHandler(this.udeNominalPowerBayteryWR_ValidationError);
            // 
            // lblNominalPowerUnit
            // 
            resources.ApplyResources(this.lblNominalPowerUnit, "lblNominalPowerUnit");
            this.lblNominalPowerUnit.Name = "lblNominalPowerUnit";
            // 
            // lblMaxCharge
            // 
            resources.ApplyResources(this.lblMaxCharge, "lblMaxCharge");
            this.lblMaxCharge.Name = "lblMaxCharge";
            // 
            // udeMaxCharge
            // 
            resources.ApplyResources(this.udeMaxCharge, "udeMaxCharge");
            this.udeMaxCharge.Name = "udeMaxCharge";
            this.udeMaxCharge.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.udeMaxCharge.PromptChar = ' ';
            this.udeMaxCharge.ValueChanged += new System.EventHandler(this.udeMaxCharge_ValueChanged);
            this.udeMaxCharge.ValidationError += new Infragistics.Win.UltraWinEditors.UltraNumericEditorBase.ValidationErrorEventHandler(this.udeMaxCharge_ValidationError);
            // 
            // lblMaxChargeUnit
            // 
            resources.ApplyResources(this.lblMaxChargeUnit, "lblMaxChargeUnit");
            this.lblMaxChargeUnit.Name = "lblMaxChargeUnit";
            // 
            // lblMaxDischarge
            // 
            resources.ApplyResources(this.lblMaxDischarge, "lblMaxDischarge");
            this.lblMaxDischarge.Name = "lblMaxDischarge";
            // 
            // udeMaxDischarge
            // 
            resources.ApplyResources(this.udeMaxDischarge, "udeMaxDischarge");
            this.udeMaxDischarge.Name = "udeMaxDischarge";
            this.udeMaxDischarge.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.udeMaxDischarge.PromptChar = ' ';
            this.udeMaxDischarge.ValueChanged += new System.EventHandler(this.udeMaxDischarge_ValueChanged);
            this.udeMaxDischarge.ValidationError += new Infragistics.Win.UltraWinEditors.UltraNumericEditorBase.ValidationErrorEventHandler(this.udeMaxDischarge_ValidationError);
            // 
            // lblMaxDischargeUnit
            // 
            resources.ApplyResources(this.lblMaxDischargeUnit, "lblMaxDischargeUnit");
            this.lblMaxDischargeUnit.Name = "lblMaxDischargeUnit";
            // 
            // lblMinSOC
            // 
            resources.ApplyResources(this.lblMinSOC, "lblMinSOC");
            this.lblMinSOC.Name = "lblMinSOC";
            // 
            // lblMaxSOC
            // 
            resources.ApplyResources(this.lblMaxSOC, "lblMaxSOC");
            this.lblMaxSOC.Name = "lblMaxSOC";
            // 
            // lblMinSOCValue
            // 
            resources.ApplyResources(this.lblMinSOCValue, "lblMinSOCValue");
            this.lblMinSOCValue.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMinSOCValue.Name = "lblMinSOCValue";
            // 
            // lblMaxSOCValue
            // 
            resources.ApplyResources(this.lblMaxSOCValue, "lblMaxSOCValue");
            this.lblMaxSOCValue.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMaxSOCValue.Name = "lblMaxSOCValue";
            // 
            // groupBoxBattery
            // 
            this.groupBoxBattery.Controls.Add(this.tableLayoutDatenblattAndConnection);
            resources.ApplyResources(this.groupBoxBattery, "groupBoxBattery");
            this.groupBoxBattery.Name = "groupBoxBattery";
            // 
            // tableLayoutDatenblattAndConnection
            // 
            resources.ApplyResources(this.tableLayoutDatenblattAndConnection, "tableLayoutDatenblattAndConnection");
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.panelBatteryInfo, 1, 1);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.lblCx, 2, 4);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.lblCxCaption, 1, 4);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.lblBatteryVoltage, 1, 0);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.udeBatteryVoltage, 2, 0);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.lblBatteryVoltageUnit, 3, 0);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.picBtnEditBatterie, 2, 1);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.lblBatDescriptionCaption, 1, 2);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.lblBatDescription, 2, 2);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.lblParallelBatteryCount, 1, 3);
            this.tableLayoutDatenblattAndConnection.Controls.Add(this.udeParallelBatteryCount, 2, 3);
            this.tableLayoutDatenblattAndConnection.Name = "tableLayoutDatenblattAndConnection";
            // 
            // panelBatteryInfo
            // 
            this.panelBatteryInfo.Controls.Add(this.lblBatVoltage);
            this.panelBatteryInfo.Controls.Add(this.lblBatType);
            this.panelBatteryInfo.Controls.Add(this.picShowBatteryDetails);
            resources.ApplyResources(this.panelBatteryInfo, "panelBatteryInfo");
            this.panelBatteryInfo.Name = "panelBatteryInfo";
            // 
            // lblBatVoltage
            // 
            resources.ApplyResources(this.lblBatVoltage, "lblBatVoltage");
            this.lblBatVoltage.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblBatVoltage.Name = "lblBatVoltage";
            // 
            // lblBatType
            // 
            resources.ApplyResources(this.lblBatType, "lblBatType");
            this.lblBatType.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblBatType.Name = "lblBatType";
            // 
            // picShowBatteryDetails
            // 
            resources.ApplyResources(this.picShowBatteryDetails, "picShowBatteryDetails");
            this.picShowBatteryDetails.Cursor = System.Windows.Forms.Cursors.Hand;
            this.picShowBatteryDetails.Image = Images.meldungen_info;
            this.picShowBatteryDetails.Name = "picShowBatteryDetails";
            this.picShowBatteryDetails.TabStop = false;
            this.picShowBatteryDetails.Click += new System.EventHandler(this.btnShowBatteryDetails_Click);
            // 
            // lblCx
            // 
            resources.ApplyResources(this.lblCx, "lblCx");
            this.lblCx.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblCx.Name = "lblCx";
            // 
            // lblCxCaption
            // 
            resources.ApplyResources(this.lblCxCaption, "lblCxCaption");
            this.lblCxCaption.Name = "lblCxCaption";
            // 
            // lblBatteryVoltage
            // 
            resources.ApplyResources(this.lblBatteryVoltage, "lblBatteryVoltage");
            this.lblBatteryVoltage.Name = "lblBatteryVoltage";
            // 
            // udeBatteryVoltage
            // 
            resources.ApplyResources(this.udeBatteryVoltage, "udeBatteryVoltage");
            this.udeBatteryVoltage.Name = "udeBatteryVoltage";
            this.udeBatteryVoltage.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.udeBatteryVoltage.PromptChar = ' ';
            this.udeBatteryVoltage.ValueChanged += new System.EventHandler(this.udeBatteryVoltage_ValueChanged);
            // 
            // lblBatteryVoltageUnit
            // 
            resources.ApplyResources(this.lblBatteryVoltageUnit, "lblBatteryVoltageUnit");
            this.lblBatteryVoltageUnit.Name = "lblBatteryVoltageUnit";
            // 
            // picBtnEditBatterie
            // 
            resources.ApplyResources(this.picBtnEditBatterie, "picBtnEditBatterie");
            this.picBtnEditBatterie.BackColor = System.Drawing.Color.White;
            this.picBtnEditBatterie.Name = "picBtnEditBatterie";
            this.picBtnEditBatterie.UseVisualStyleBackColor = true;
            this.picBtnEditBatterie.Click += new System.EventHandler(this.btnOpenBatteryDatasheet_Click);
            // 
            // lblBatDescriptionCaption
            // 
            resources.ApplyResources(this.lblBatDescriptionCaption, "lblBatDescriptionCaption");
            this.lblBatDescriptionCaption.Name = "lblBatDescriptionCaption";
            // 
            // lblBatDescription
            // 
            resources.ApplyResources(this.lblBatDescription, "lblBatDescription");
            this.lblBatDescription.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblBatDescription.Name = "lblBatDescription";
            // 
            // lblParallelBatteryCount
            // 
            resources.ApplyResources(this.lblParallelBatteryCount, "lblParallelBatteryCount");
            this.lblParallelBatteryCount.Name = "lblParallelBatteryCount";
            // 
            // udeParallelBatteryCount
            // 
            resources.ApplyResources(this.udeParallelBatteryCount, "udeParallelBatteryCount");
            this.udeParallelBatteryCount.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button3D;
            this.udeParallelBatteryCount.Name = "udeParallelBatteryCount";
            this.udeParallelBatteryCount.PromptChar = ' ';
            this.udeParallelBatteryCount.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always;
            this.udeParallelBatteryCount.ValueChanged += new System.EventHandler(this.udeParallelBatteryCount_ValueChanged);
            // 
            // ucBatterySystem
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutMain);
            this.Name = "ucBatterySystem";
            this.tableLayoutMain.ResumeLayout(false);
            this.panelSummary.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxDbSelection)).EndInit();
            this.groupBoxDbSelection.ResumeLayout(false);
            this.tableLayoutDbSelection.ResumeLayout(false);
            this.panelSaveButtons.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxParameters)).EndInit();
            this.groupBoxParameters.ResumeLayout(false);
            this.tableLayoutParameters.ResumeLayout(false);
            this.tableLayoutParameters.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.udeNominalPowerBayteryWR)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeMaxCharge)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeMaxDischarge)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxBattery)).EndInit();
            this.groupBoxBattery.ResumeLayout(false);
            this.tableLayoutDatenblattAndConnection.ResumeLayout(false);
            this.tableLayoutDatenblattAndConnection.PerformLayout();
            this.panelBatteryInfo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picShowBatteryDetails)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeBatteryVoltage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udeParallelBatteryCount)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ToolStripButton toolStripButton1;
        private System.Windows.Forms.ToolStripButton toolStripButton2;
        private System.Windows.Forms.ToolStripButton toolStripButton3;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton toolStripButton4;
        private System.Windows.Forms.TableLayoutPanel tableLayoutMain;
        private System.Windows.Forms.TableLayoutPanel tableLayoutParameters;
        private System.Windows.Forms.Label lblMaxDischarge;
        private System.Windows.Forms.Label lblMaxCharge;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor udeMaxCharge;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor udeMaxDischarge;
        private System.Windows.Forms.Label lblNominalPowerUnit;
        private System.Windows.Forms.Label lblMaxChargeUnit;
        private System.Windows.Forms.LinkLabel linkDoWirkungsgradFormular;
        private System.Windows.Forms.Label lblMaxDischargeUnit;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor udeNominalPowerBayteryWR;
        private System.Windows.Forms.Label lblNominalPowerBayteryWR;
        private System.Windows.Forms.LinkLabel linkChargeStrategyParameters;
        private Infragistics.Win.Misc.UltraGroupBox groupBoxParameters;
        private System.Windows.Forms.Label lblMinSOC;
        private System.Windows.Forms.Label lblMaxSOC;
        private System.Windows.Forms.Label lblMinSOCValue;
        private System.Windows.Forms.Label lblMaxSOCValue;
        private System.Windows.Forms.Panel flowLayPnlDbFastSelection;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnSaveAs;
        private System.Windows.Forms.Panel panelSummary;
        private System.Windows.Forms.Label lblBatEnergyVal;
        private System.Windows.Forms.Label lblBatSummary;
        private System.Windows.Forms.Label lblBatSummaryHeader;
        private System.Windows.Forms.Label lablBatEnergyHeader;
        private Infragistics.Win.Misc.UltraGroupBox groupBoxBattery;
        private System.Windows.Forms.TableLayoutPanel tableLayoutDatenblattAndConnection;
        private System.Windows.Forms.Panel panelBatteryInfo;
        private System.Windows.Forms.Label lblBatVoltage;
        private System.Windows.Forms.Label lblBatType;
        private System.Windows.Forms.PictureBox picShowBatteryDetails;
        private System.Windows.Forms.Label lblCx;
        private System.Windows.Forms.Label lblCxCaption;
        private System.Windows.Forms.Label lblBatteryVoltage;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor udeBatteryVoltage;
        private System.Windows.Forms.Label lblBatteryVoltageUnit;
        private System.Windows.Forms.Button picBtnEditBatterie;
        private System.Windows.Forms.Label lblBatDescriptionCaption;
        private System.Windows.Forms.Label lblBatDescription;
        private System.Windows.Forms.Label lblParallelBatteryCount;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor udeParallelBatteryCount;
        private Infragistics.Win.Misc.UltraGroupBox groupBoxDbSelection;
        private System.Windows.Forms.TableLayoutPanel tableLayoutDbSelection;
        private System.Windows.Forms.Panel panelSaveButtons;
    }
}
