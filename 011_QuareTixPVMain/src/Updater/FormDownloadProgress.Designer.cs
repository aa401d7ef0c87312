namespace QuareTix.PV.Main.Updater
{
    partial class FormDownloadProgress
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDownloadProgress));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.mainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.panelCancelButton = new System.Windows.Forms.Panel();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.panelProgress = new System.Windows.Forms.TableLayoutPanel();
            this.labelProgressBar = new System.Windows.Forms.Label();
            this.ultraProgressBar = new Infragistics.Win.UltraWinProgressBar.UltraProgressBar();
            this.labelRunningTime2 = new System.Windows.Forms.Label();
            this.labelRecTimeRemaining2 = new System.Windows.Forms.Label();
            this.labelRunningTime1 = new System.Windows.Forms.Label();
            this.labelRecTimeRemaining1 = new System.Windows.Forms.Label();
            this.labelTransmitted2 = new System.Windows.Forms.Label();
            this.labelSpeed2 = new System.Windows.Forms.Label();
            this.labelActualValue2 = new System.Windows.Forms.Label();
            this.mainTableLayoutPanel.SuspendLayout();
            this.panelCancelButton.SuspendLayout();
            this.panelProgress.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainTableLayoutPanel
            // 
            this.mainTableLayoutPanel.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.mainTableLayoutPanel, "mainTableLayoutPanel");
            this.mainTableLayoutPanel.Controls.Add(this.panelCancelButton, 0, 2);
            this.mainTableLayoutPanel.Controls.Add(this.panelProgress, 0, 1);
            this.mainTableLayoutPanel.Name = "mainTableLayoutPanel";
            // 
            // panelCancelButton
            // 
            this.panelCancelButton.Controls.Add(this.buttonCancel);
            resources.ApplyResources(this.panelCancelButton, "panelCancelButton");
            this.panelCancelButton.Name = "panelCancelButton";
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Ignore;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // panelProgress
            // 
            this.panelProgress.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.panelProgress, "panelProgress");
            this.panelProgress.Controls.Add(this.labelProgressBar, 1, 3);
            this.panelProgress.Controls.Add(this.ultraProgressBar, 1, 4);
            this.panelProgress.Controls.Add(this.labelRunningTime2, 2, 1);
            this.panelProgress.Controls.Add(this.labelRecTimeRemaining2, 2, 2);
            this.panelProgress.Controls.Add(this.labelRunningTime1, 1, 1);
            this.panelProgress.Controls.Add(this.labelRecTimeRemaining1, 1, 2);
            this.panelProgress.Controls.Add(this.labelTransmitted2, 1, 0);
            this.panelProgress.Controls.Add(this.labelSpeed2, 2, 0);
            this.panelProgress.Controls.Add(this.labelActualValue2, 2, 3);
            this.panelProgress.Name = "panelProgress";
            // 
            // labelProgressBar
            // 
            resources.ApplyResources(this.labelProgressBar, "labelProgressBar");
            this.labelProgressBar.Name = "labelProgressBar";
            // 
            // ultraProgressBar
            // 
            resources.ApplyResources(this.ultraProgressBar, "ultraProgressBar");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            this.ultraProgressBar.Appearance = appearance1;
            this.panelProgress.SetColumnSpan(this.ultraProgressBar, 2);
            this.ultraProgressBar.Name = "ultraProgressBar";
            // 
            // labelRunningTime2
            // 
            resources.ApplyResources(this.labelRunningTime2, "labelRunningTime2");
            this.labelRunningTime2.Name = "labelRunningTime2";
            // 
            // labelRecTimeRemaining2
            // 
            resources.ApplyResources(this.labelRecTimeRemaining2, "labelRecTimeRemaining2");
            this.labelRecTimeRemaining2.Name = "labelRecTimeRemaining2";
            // 
            // labelRunningTime1
            // 
            resources.ApplyResources(this.labelRunningTime1, "labelRunningTime1");
            this.labelRunningTime1.Name = "labelRunningTime1";
            // 
            // labelRecTimeRemaining1
            // 
            resources.ApplyResources(this.labelRecTimeRemaining1, "labelRecTimeRemaining1");
            this.labelRecTimeRemaining1.Name = "labelRecTimeRemaining1";
            // 
            // labelTransmitted2
            // 
            resources.ApplyResources(this.labelTransmitted2, "labelTransmitted2");
            this.labelTransmitted2.Name = "labelTransmitted2";
            // 
            // labelSpeed2
            // 
            resources.ApplyResources(this.labelSpeed2, "labelSpeed2");
            this.labelSpeed2.Name = "labelSpeed2";
            // 
            // labelActualValue2
            // 
            resources.ApplyResources(this.labelActualValue2, "labelActualValue2");
            this.labelActualValue2.Name = "labelActualValue2";
            // 
            // FormDownloadProgress
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.mainTableLayoutPanel);
            this.Name = "FormDownloadProgress";
            this.mainTableLayoutPanel.ResumeLayout(false);
            this.panelCancelButton.ResumeLayout(false);
            this.panelProgress.ResumeLayout(false);
            this.panelProgress.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel mainTableLayoutPanel;
        private System.Windows.Forms.Panel panelCancelButton;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.TableLayoutPanel panelProgress;
        private System.Windows.Forms.Label labelRunningTime1;
        private System.Windows.Forms.Label labelRecTimeRemaining1;
        private System.Windows.Forms.Label labelSpeed2;
        private System.Windows.Forms.Label labelProgressBar;
        private Infragistics.Win.UltraWinProgressBar.UltraProgressBar ultraProgressBar;
        private System.Windows.Forms.Label labelRunningTime2;
        private System.Windows.Forms.Label labelRecTimeRemaining2;
        private System.Windows.Forms.Label labelTransmitted2;
        private System.Windows.Forms.Label labelActualValue2;
    }
}
