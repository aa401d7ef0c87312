namespace QuareTix.PV.Main.GUI._Views
{
   partial class TariffPanelForm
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
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TariffPanelForm));
         Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
         this.labelProgress = new System.Windows.Forms.Label();
         this.progress = new Infragistics.Win.UltraWinProgressBar.UltraProgressBar();
         this.button1 = new System.Windows.Forms.Button();
         this.labelElapsedTimeDescription = new System.Windows.Forms.Label();
         this.labelRemainingTimeDescription = new System.Windows.Forms.Label();
         this.labelRemainingTime = new System.Windows.Forms.Label();
         this.labelElapsedTime = new System.Windows.Forms.Label();
         this.labelSimulationDateDescription = new System.Windows.Forms.Label();
         this.tableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
         this.tariffPanel = new System.Windows.Forms.Panel();
         this.tableLayoutPanel.SuspendLayout();
         this.tariffPanel.SuspendLayout();
         this.SuspendLayout();
         // 
         // labelProgress
         // 
         resources.ApplyResources(this.labelProgress, "labelProgress");
         this.labelProgress.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
         this.labelProgress.Name = "labelProgress";
         // 
         // progress
         // 
         resources.ApplyResources(this.progress, "progress");
         this.progress.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
         appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
         resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
         resources.ApplyResources(appearance1, "appearance1");
         appearance1.ForceApplyResources = "FontData|";
         this.progress.FillAppearance = appearance1;
         this.progress.Name = "progress";
         this.progress.Step = 1;
         this.progress.TextVisible = false;
         this.progress.UseAppStyling = false;
         this.progress.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
         // 
         // button1
         // 
         resources.ApplyResources(this.button1, "button1");
         this.button1.Image = global::QuareTix.PV.Main.Images.simulation;
         this.button1.Name = "button1";
         this.button1.UseVisualStyleBackColor = true;
         this.button1.Click += new System.EventHandler(this.button1_Click);
         // 
         // labelElapsedTimeDescription
         // 
         resources.ApplyResources(this.labelElapsedTimeDescription, "labelElapsedTimeDescription");
         this.labelElapsedTimeDescription.Name = "labelElapsedTimeDescription";
         // 
         // labelRemainingTimeDescription
         // 
         resources.ApplyResources(this.labelRemainingTimeDescription, "labelRemainingTimeDescription");
         this.labelRemainingTimeDescription.Name = "labelRemainingTimeDescription";
         // 
         // labelRemainingTime
         // 
         resources.ApplyResources(this.labelRemainingTime, "labelRemainingTime");
         this.labelRemainingTime.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
         this.labelRemainingTime.Name = "labelRemainingTime";
         // 
         // labelElapsedTime
         // 
         resources.ApplyResources(this.labelElapsedTime, "labelElapsedTime");
         this.labelElapsedTime.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
         this.labelElapsedTime.Name = "labelElapsedTime";
         // 
         // labelSimulationDateDescription
         // 
         resources.ApplyResources(this.labelSimulationDateDescription, "labelSimulationDateDescription");
         this.labelSimulationDateDescription.Name = "labelSimulationDateDescription";
         // 
         // tableLayoutPanel
         // 
         resources.ApplyResources(this.tableLayoutPanel, "tableLayoutPanel");
         this.tableLayoutPanel.Controls.Add(this.button1, 0, 1);
         this.tableLayoutPanel.Controls.Add(this.tariffPanel, 0, 0);
         this.tableLayoutPanel.Name = "tableLayoutPanel";
         // 
         // tariffPanel
         // 
         this.tariffPanel.Controls.Add(this.labelRemainingTimeDescription);
         this.tariffPanel.Controls.Add(this.labelSimulationDateDescription);
         this.tariffPanel.Controls.Add(this.labelProgress);
         this.tariffPanel.Controls.Add(this.labelElapsedTime);
         this.tariffPanel.Controls.Add(this.progress);
         this.tariffPanel.Controls.Add(this.labelRemainingTime);
         this.tariffPanel.Controls.Add(this.labelElapsedTimeDescription);
         resources.ApplyResources(this.tariffPanel, "tariffPanel");
         this.tariffPanel.Name = "tariffPanel";
         // 
         // TariffPanelForm
         // 
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
         this.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange;
         resources.ApplyResources(this, "$this");
         this.ControlBox = false;
         this.Controls.Add(this.tableLayoutPanel);
         this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
         this.Name = "TariffPanelForm";
         this.tableLayoutPanel.ResumeLayout(false);
         this.tariffPanel.ResumeLayout(false);
         this.tariffPanel.PerformLayout();
         this.ResumeLayout(false);
      }

      private System.Windows.Forms.Label labelProgress;
      private Infragistics.Win.UltraWinProgressBar.UltraProgressBar progress;
      private System.Windows.Forms.Button button1;
      private System.Windows.Forms.Label labelElapsedTimeDescription;
      private System.Windows.Forms.Label labelRemainingTimeDescription;
      private System.Windows.Forms.Label labelRemainingTime;
      private System.Windows.Forms.Label labelElapsedTime;
      private System.Windows.Forms.Label labelSimulationDateDescription;
      private System.Windows.Forms.TableLayoutPanel tableLayoutPanel;
      private System.Windows.Forms.Panel tariffPanel;
   }
}
