namespace QuareTix.PV.Main.GUI
{
    partial class FormBatterieschonbetrieb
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBatterieschonbetrieb));
            Infragistics.Shared.DateTimeIncrement dateTimeIncrement1 = new Infragistics.Shared.DateTimeIncrement();
            Infragistics.Shared.DateTimeIncrement dateTimeIncrement2 = new Infragistics.Shared.DateTimeIncrement();
            Infragistics.Shared.DateTimeIncrement dateTimeIncrement3 = new Infragistics.Shared.DateTimeIncrement();
            Infragistics.Shared.DateTimeIncrement dateTimeIncrement4 = new Infragistics.Shared.DateTimeIncrement();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.helpBtn = new System.Windows.Forms.Button();
            this.btnReset = new System.Windows.Forms.Button();
            this.btnReload = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.tableLayoutPanelStufen = new System.Windows.Forms.TableLayoutPanel();
            this.labelSoc = new System.Windows.Forms.Label();
            this.labelStufe3 = new System.Windows.Forms.Label();
            this.ltValueStufe3 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelStufe2 = new System.Windows.Forms.Label();
            this.labelStufe1 = new System.Windows.Forms.Label();
            this.ltValueStufe2 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ltValueStufe1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelTime2 = new System.Windows.Forms.Label();
            this.maskedEditTime2Stufe1 = new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit();
            this.maskedEditTime2Stufe2 = new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit();
            this.labelTime1 = new System.Windows.Forms.Label();
            this.maskedEditTime1Stufe1 = new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit();
            this.maskedEditTime1Stufe2 = new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit();
            this.labelStufe1Time = new System.Windows.Forms.Label();
            this.labelStufe2Time = new System.Windows.Forms.Label();
            this.labelStufe3Time = new System.Windows.Forms.Label();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.tableLayoutPanelStufen.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ltValueStufe3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ltValueStufe2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ltValueStufe1)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanelMain
            // 
            this.tableLayoutPanelMain.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 0);
            this.tableLayoutPanelMain.Controls.Add(this.tableLayoutPanelStufen, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.helpBtn);
            this.panelButtons.Controls.Add(this.btnReset);
            this.panelButtons.Controls.Add(this.btnReload);
            this.panelButtons.Controls.Add(this.btnClose);
            this.panelButtons.Controls.Add(this.btnOk);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // helpBtn
            // 
            resources.ApplyResources(this.helpBtn, "helpBtn");
            this.helpBtn.Image = Images.help;
            this.helpBtn.Name = "helpBtn";
            this.helpBtn.UseVisualStyleBackColor = true;
            this.helpBtn.Click += new System.EventHandler(this.helpBtn_Click);
            // 
            // btnReset
            // 
            resources.ApplyResources(this.btnReset, "btnReset");
            this.btnReset.Name = "btnReset";
            this.btnReset.UseVisualStyleBackColor = true;
            this.btnReset.Click += new System.EventHandler(this.btnReset_Click);
            // 
            // btnReload
            // 
            resources.ApplyResources(this.btnReload, "btnReload");
            this.btnReload.Name = "btnReload";
            this.btnReload.UseVisualStyleBackColor = true;
            this.btnReload.Click += new System.EventHandler(this.btnReload_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.Btn_Click);
            // 
            // tableLayoutPanelStufen
            // 
            resources.ApplyResources(this.tableLayoutPanelStufen, "tableLayoutPanelStufen");
            this.tableLayoutPanelStufen.Controls.Add(this.labelSoc, 2, 1);
            this.tableLayoutPanelStufen.Controls.Add(this.labelStufe3, 1, 4);
            this.tableLayoutPanelStufen.Controls.Add(this.ltValueStufe3, 2, 4);
            this.tableLayoutPanelStufen.Controls.Add(this.labelStufe2, 1, 3);
            this.tableLayoutPanelStufen.Controls.Add(this.labelStufe1, 1, 2);
            this.tableLayoutPanelStufen.Controls.Add(this.ltValueStufe2, 2, 3);
            this.tableLayoutPanelStufen.Controls.Add(this.ltValueStufe1, 2, 2);
            this.tableLayoutPanelStufen.Controls.Add(this.labelTime2, 6, 1);
            this.tableLayoutPanelStufen.Controls.Add(this.maskedEditTime2Stufe1, 6, 2);
            this.tableLayoutPanelStufen.Controls.Add(this.maskedEditTime2Stufe2, 6, 3);
            this.tableLayoutPanelStufen.Controls.Add(this.labelTime1, 4, 1);
            this.tableLayoutPanelStufen.Controls.Add(this.maskedEditTime1Stufe1, 4, 2);
            this.tableLayoutPanelStufen.Controls.Add(this.maskedEditTime1Stufe2, 4, 3);
            this.tableLayoutPanelStufen.Controls.Add(this.labelStufe1Time, 3, 2);
            this.tableLayoutPanelStufen.Controls.Add(this.labelStufe2Time, 3, 3);
            this.tableLayoutPanelStufen.Controls.Add(this.labelStufe3Time, 3, 4);
            this.tableLayoutPanelStufen.Name = "tableLayoutPanelStufen";
            // 
            // labelSoc
            // 
            resources.ApplyResources(this.labelSoc, "labelSoc");
            this.labelSoc.Name = "labelSoc";
            // 
            // labelStufe3
            // 
            resources.ApplyResources(this.labelStufe3, "labelStufe3");
            this.labelStufe3.Name = "labelStufe3";
            // 
            // ltValueStufe3
            // 
            resources.ApplyResources(this.ltValueStufe3, "ltValueStufe3");
            this.ltValueStufe3.Name = "ltValueStufe3";
            this.ltValueStufe3.PromptChar = ' ';
            // 
            // labelStufe2
            // 
            resources.ApplyResources(this.labelStufe2, "labelStufe2");
            this.labelStufe2.Name = "labelStufe2";
            // 
            // labelStufe1
            // 
            resources.ApplyResources(this.labelStufe1, "labelStufe1");
            this.labelStufe1.Name = "labelStufe1";
            // 
            // ltValueStufe2
            // 
            resources.ApplyResources(this.ltValueStufe2, "ltValueStufe2");
            this.ltValueStufe2.Name = "ltValueStufe2";
            this.ltValueStufe2.PromptChar = ' ';
            // 
            // ltValueStufe1
            // 
            resources.ApplyResources(this.ltValueStufe1, "ltValueStufe1");
            this.ltValueStufe1.Name = "ltValueStufe1";
            this.ltValueStufe1.PromptChar = ' ';
            // 
            // labelTime2
            // 
            resources.ApplyResources(this.labelTime2, "labelTime2");
            this.labelTime2.Name = "labelTime2";
            // 
            // maskedEditTime2Stufe1
            // 
            resources.ApplyResources(this.maskedEditTime2Stufe1, "maskedEditTime2Stufe1");
            this.maskedEditTime2Stufe1.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Time;
            this.maskedEditTime2Stufe1.InputMask = "hh:mm";
            this.maskedEditTime2Stufe1.Name = "maskedEditTime2Stufe1";
            this.maskedEditTime2Stufe1.PromptChar = ' ';
            this.maskedEditTime2Stufe1.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnRight;
            this.maskedEditTime2Stufe1.SpinButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton;
            dateTimeIncrement1.Minutes = 15;
            this.maskedEditTime2Stufe1.SpinIncrement = dateTimeIncrement1;
            this.maskedEditTime2Stufe1.MaskValidationError += new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.MaskValidationErrorEventHandler(this.maskedEditPruefung_MaskValidationError);
            this.maskedEditTime2Stufe1.Leave += new System.EventHandler(this.maskedEditTime2Stufe1_Leave);
            // 
            // maskedEditTime2Stufe2
            // 
            resources.ApplyResources(this.maskedEditTime2Stufe2, "maskedEditTime2Stufe2");
            this.maskedEditTime2Stufe2.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Time;
            this.maskedEditTime2Stufe2.InputMask = "hh:mm";
            this.maskedEditTime2Stufe2.Name = "maskedEditTime2Stufe2";
            this.maskedEditTime2Stufe2.PromptChar = ' ';
            this.maskedEditTime2Stufe2.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnRight;
            this.maskedEditTime2Stufe2.SpinButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton;
            dateTimeIncrement2.Minutes = 15;
            this.maskedEditTime2Stufe2.SpinIncrement = dateTimeIncrement2;
            this.maskedEditTime2Stufe2.MaskValidationError += new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.MaskValidationErrorEventHandler(this.maskedEditPruefung_MaskValidationError);
            this.maskedEditTime2Stufe2.Leave += new System.EventHandler(this.maskedEditTime2Stufe2_Leave);
            // 
            // labelTime1
            // 
            resources.ApplyResources(this.labelTime1, "labelTime1");
            this.labelTime1.Name = "labelTime1";
            // 
            // maskedEditTime1Stufe1
            // 
            resources.ApplyResources(this.maskedEditTime1Stufe1, "maskedEditTime1Stufe1");
            this.maskedEditTime1Stufe1.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Time;
            this.maskedEditTime1Stufe1.InputMask = "hh:mm";
            this.maskedEditTime1Stufe1.Name = "maskedEditTime1Stufe1";
            this.maskedEditTime1Stufe1.PromptChar = ' ';
            this.maskedEditTime1Stufe1.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnRight;
            this.maskedEditTime1Stufe1.SpinButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton;
            dateTimeIncrement3.Minutes = 15;
            this.maskedEditTime1Stufe1.SpinIncrement = dateTimeIncrement3;
            this.maskedEditTime1Stufe1.MaskValidationError += new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.MaskValidationErrorEventHandler(this.maskedEditPruefung_MaskValidationError);
            this.maskedEditTime1Stufe1.Leave += new System.EventHandler(this.maskedEditTime1Stufe1_Leave);
            // 
            // maskedEditTime1Stufe2
            // 
            resources.ApplyResources(this.maskedEditTime1Stufe2, "maskedEditTime1Stufe2");
            this.maskedEditTime1Stufe2.EditAs = Infragistics.Win.UltraWinMaskedEdit.EditAsType.Time;
            this.maskedEditTime1Stufe2.InputMask = "hh:mm";
            this.maskedEditTime1Stufe2.Name = "maskedEditTime1Stufe2";
            this.maskedEditTime1Stufe2.PromptChar = ' ';
            this.maskedEditTime1Stufe2.SpinButtonDisplayStyle = Infragistics.Win.SpinButtonDisplayStyle.OnRight;
            this.maskedEditTime1Stufe2.SpinButtonStyle = Infragistics.Win.UIElementButtonStyle.OfficeXPToolbarButton;
            dateTimeIncrement4.Minutes = 15;
            this.maskedEditTime1Stufe2.SpinIncrement = dateTimeIncrement4;
            this.maskedEditTime1Stufe2.MaskValidationError += new Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit.MaskValidationErrorEventHandler(this.maskedEditPruefung_MaskValidationError);
            this.maskedEditTime1Stufe2.Leave += new System.EventHandler(this.maskedEditTime1Stufe2_Leave);
            // 
            // labelStufe1Time
            // 
            resources.ApplyResources(this.labelStufe1Time, "labelStufe1Time");
            this.labelStufe1Time.Name = "labelStufe1Time";
            // 
            // labelStufe2Time
            // 
            resources.ApplyResources(this.labelStufe2Time, "labelStufe2Time");
            this.labelStufe2Time.Name = "labelStufe2Time";
            // 
            // labelStufe3Time
            // 
            resources.ApplyResources(this.labelStufe3Time, "labelStufe3Time");
            this.labelStufe3Time.Name = "labelStufe3Time";
            // 
            // FormBatterieschonbetrieb
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormBatterieschonbetrieb";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.help);
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.tableLayoutPanelStufen.ResumeLayout(false);
            this.tableLayoutPanelStufen.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ltValueStufe3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ltValueStufe2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ltValueStufe1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelStufen;
        private Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit maskedEditTime2Stufe2;
        private Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit maskedEditTime2Stufe1;
        private Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit maskedEditTime1Stufe2;
        private System.Windows.Forms.Label labelTime2;
        private System.Windows.Forms.Label labelSoc;
        private System.Windows.Forms.Label labelStufe3;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ltValueStufe3;
        private System.Windows.Forms.Label labelStufe2;
        private System.Windows.Forms.Label labelTime1;
        private System.Windows.Forms.Label labelStufe1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ltValueStufe2;
        private Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit maskedEditTime1Stufe1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ltValueStufe1;
        private System.Windows.Forms.Button btnReset;
        private System.Windows.Forms.Button btnReload;
        private System.Windows.Forms.Label labelStufe1Time;
        private System.Windows.Forms.Label labelStufe2Time;
        private System.Windows.Forms.Label labelStufe3Time;
        private System.Windows.Forms.Button helpBtn;
    }
}
