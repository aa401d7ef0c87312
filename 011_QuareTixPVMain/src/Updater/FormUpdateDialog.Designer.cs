namespace QuareTix.PV.Main.Updater
{
  using ProgramConfiguration;

  /// <remarks />
  public partial class FormUpdateDialog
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

    #region Windows Form Designer generated code

    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormUpdateDialog));

      this.panel1 = new System.Windows.Forms.Panel();
      this.buttonHelp = new System.Windows.Forms.Button();
      this.buttonUpdate = new System.Windows.Forms.Button();
      this.buttonCancel = new System.Windows.Forms.Button();
      this.labelUpdateTypeMessage = new System.Windows.Forms.Label();
      this.mainTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
      this.panelUpdateInfo = new System.Windows.Forms.Panel();
      this.linkLabelUrl = new System.Windows.Forms.LinkLabel();
      this.labelUpdateInfo = new System.Windows.Forms.Label();
      this.panel1.SuspendLayout();
      this.mainTableLayoutPanel.SuspendLayout();
      this.panelUpdateInfo.SuspendLayout();
      this.SuspendLayout();
      // 
      // panel1
      // 
      resources.ApplyResources(this.panel1, "panel1");
      this.panel1.Controls.Add(this.buttonHelp);
      this.panel1.Controls.Add(this.buttonUpdate);
      this.panel1.Controls.Add(this.buttonCancel);
      this.panel1.Name = "panel1";
      // 
      // buttonHelp
      // 
      resources.ApplyResources(this.buttonHelp, "buttonHelp");
      this.buttonHelp.Image = Images.help;
      this.buttonHelp.Name = "buttonHelp";
      this.buttonHelp.UseVisualStyleBackColor = true;
      this.buttonHelp.Click += new System.EventHandler(this.buttonHelp_Click);
      this.buttonHelp.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.buttonHelp_HelpRequested);
      // 
      // buttonUpdate
      // 
      resources.ApplyResources(this.buttonUpdate, "buttonUpdate");
      this.buttonUpdate.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.buttonUpdate.Name = "buttonUpdate";
      this.buttonUpdate.UseVisualStyleBackColor = true;
      // 
      // buttonCancel
      // 
      resources.ApplyResources(this.buttonCancel, "buttonCancel");
      this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.buttonCancel.Name = "buttonCancel";
      this.buttonCancel.UseVisualStyleBackColor = true;
      // 
      // labelUpdateTypeMessage
      // 
      resources.ApplyResources(this.labelUpdateTypeMessage, "labelUpdateTypeMessage");
      this.labelUpdateTypeMessage.Name = "labelUpdateTypeMessage";
      // 
      // mainTableLayoutPanel
      // 
      this.mainTableLayoutPanel.BackColor = System.Drawing.SystemColors.ButtonHighlight;
      resources.ApplyResources(this.mainTableLayoutPanel, "mainTableLayoutPanel");
      this.mainTableLayoutPanel.Controls.Add(this.labelUpdateTypeMessage, 0, 0);
      this.mainTableLayoutPanel.Controls.Add(this.panelUpdateInfo, 0, 1);
      this.mainTableLayoutPanel.Controls.Add(this.panel1, 0, 2);
      this.mainTableLayoutPanel.Name = "mainTableLayoutPanel";
      // 
      // panelUpdateInfo
      // 
      this.panelUpdateInfo.Controls.Add(this.linkLabelUrl);
      this.panelUpdateInfo.Controls.Add(this.labelUpdateInfo);
      resources.ApplyResources(this.panelUpdateInfo, "panelUpdateInfo");
      this.panelUpdateInfo.Name = "panelUpdateInfo";
      // 
      // linkLabelUrl
      // 
      this.linkLabelUrl.BackColor = System.Drawing.Color.Transparent;
      resources.ApplyResources(this.linkLabelUrl, "linkLabelUrl");
      this.linkLabelUrl.Name = "linkLabelUrl";
      this.linkLabelUrl.TabStop = true;
      this.linkLabelUrl.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelUrl_LinkClicked);
      // 
      // labelUpdateInfo
      // 
      resources.ApplyResources(this.labelUpdateInfo, "labelUpdateInfo");
      this.labelUpdateInfo.ForeColor = System.Drawing.SystemColors.Highlight;
      this.labelUpdateInfo.Name = "labelUpdateInfo";
      // 
      // FormUpdateDialog
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.mainTableLayoutPanel);
      this.MaximizeBox = false;
      this.Name = "FormUpdateDialog";
      this.panel1.ResumeLayout(false);
      this.mainTableLayoutPanel.ResumeLayout(false);
      this.mainTableLayoutPanel.PerformLayout();
      this.panelUpdateInfo.ResumeLayout(false);
      this.ResumeLayout(false);

    }

    #endregion

    private System.Windows.Forms.Panel panel1;
    private System.Windows.Forms.Button buttonHelp;
    private System.Windows.Forms.Button buttonUpdate;
    private System.Windows.Forms.Button buttonCancel;
    private System.Windows.Forms.Label labelUpdateTypeMessage;
    private System.Windows.Forms.TableLayoutPanel mainTableLayoutPanel;
    private System.Windows.Forms.Panel panelUpdateInfo;
    private System.Windows.Forms.LinkLabel linkLabelUrl;
    private System.Windows.Forms.Label labelUpdateInfo;
  }
}
