namespace QuareTix.PV.Main.GUI
{
  public partial class FormError : System.Windows.Forms.Form
  {
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Button ButtonClose;
    private System.Windows.Forms.Label labelTitle;
    private System.Windows.Forms.Button ButtonSend;
    private System.Windows.Forms.LinkLabel linkLabel1;
    private System.Windows.Forms.Label labelMessage;
    private System.Windows.Forms.PictureBox pictureBoxError;
    private System.Windows.Forms.Label labelBackground;
    private System.Windows.Forms.CheckBox checkBoxIncludeProject;
    private System.Windows.Forms.TextBox richTextBox1;
    private System.Windows.Forms.Label labelDescription;
    private System.Windows.Forms.Label labelInfo;
    private System.Windows.Forms.Label labelNote;
    private Infragistics.Win.Misc.UltraGroupBox groupBoxInfo;
    private Infragistics.Win.Misc.UltraGroupBox groupBoxReport;
    private System.Windows.Forms.Label labelInfoDetails;

    protected override void Dispose(bool disposing)
    {
      if (disposing && this.components != null)
      {
        this.components.Dispose();
      }

      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormError));
      this.ButtonClose = new System.Windows.Forms.Button();
      this.labelTitle = new System.Windows.Forms.Label();
      this.ButtonSend = new System.Windows.Forms.Button();
      this.linkLabel1 = new System.Windows.Forms.LinkLabel();
      this.labelMessage = new System.Windows.Forms.Label();
      this.labelBackground = new System.Windows.Forms.Label();
      this.pictureBoxError = new System.Windows.Forms.PictureBox();
      this.checkBoxIncludeProject = new System.Windows.Forms.CheckBox();
      this.richTextBox1 = new System.Windows.Forms.TextBox();
      this.labelDescription = new System.Windows.Forms.Label();
      this.labelInfo = new System.Windows.Forms.Label();
      this.labelNote = new System.Windows.Forms.Label();
      this.groupBoxInfo = new Infragistics.Win.Misc.UltraGroupBox();
      this.groupBoxReport = new Infragistics.Win.Misc.UltraGroupBox();
      this.labelInfoDetails = new System.Windows.Forms.Label();
      ((System.ComponentModel.ISupportInitialize)this.pictureBoxError).BeginInit();
      ((System.ComponentModel.ISupportInitialize)this.groupBoxInfo).BeginInit();
      this.groupBoxInfo.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)this.groupBoxReport).BeginInit();
      this.groupBoxReport.SuspendLayout();
      this.SuspendLayout();
      resources.ApplyResources(this.ButtonClose, "ButtonClose");
      this.ButtonClose.Name = "ButtonClose";
      this.ButtonClose.UseVisualStyleBackColor = true;
      this.ButtonClose.Click += new System.EventHandler(this.Button1_Click);
      resources.ApplyResources(this.labelTitle, "labelTitle");
      this.labelTitle.BackColor = System.Drawing.Color.White;
      this.labelTitle.Name = "labelTitle";
      resources.ApplyResources(this.ButtonSend, "ButtonSend");
      this.ButtonSend.Name = "ButtonSend";
      this.ButtonSend.UseVisualStyleBackColor = true;
      this.ButtonSend.Click += new System.EventHandler(this.ButtonSend_Click);
      resources.ApplyResources(this.linkLabel1, "linkLabel1");
      this.linkLabel1.Name = "linkLabel1";
      this.linkLabel1.TabStop = true;
      this.linkLabel1.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkLabel1_LinkClicked);
      resources.ApplyResources(this.labelMessage, "labelMessage");
      this.labelMessage.Name = "labelMessage";
      resources.ApplyResources(this.labelBackground, "labelBackground");
      this.labelBackground.BackColor = System.Drawing.Color.White;
      this.labelBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.labelBackground.Name = "labelBackground";
      resources.ApplyResources(this.pictureBoxError, "pictureBoxError");
      this.pictureBoxError.BackColor = System.Drawing.Color.White;
      this.pictureBoxError.Image = Images.error_32x32;
      this.pictureBoxError.Name = "pictureBoxError";
      this.pictureBoxError.TabStop = false;
      resources.ApplyResources(this.checkBoxIncludeProject, "checkBoxIncludeProject");
      this.checkBoxIncludeProject.Checked = true;
      this.checkBoxIncludeProject.CheckState = System.Windows.Forms.CheckState.Checked;
      this.checkBoxIncludeProject.Name = "checkBoxIncludeProject";
      this.checkBoxIncludeProject.UseVisualStyleBackColor = true;
      resources.ApplyResources(this.richTextBox1, "richTextBox1");
      this.richTextBox1.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
      this.richTextBox1.Name = "richTextBox1";
      this.richTextBox1.Enter += new System.EventHandler(this.Richtextbox1_Enter);
      resources.ApplyResources(this.labelDescription, "labelDescription");
      this.labelDescription.Name = "labelDescription";
      resources.ApplyResources(this.labelInfo, "labelInfo");
      this.labelInfo.Name = "labelInfo";
      resources.ApplyResources(this.labelNote, "labelNote");
      this.labelNote.Name = "labelNote";
      this.groupBoxInfo.Controls.Add(this.labelInfoDetails);
      this.groupBoxInfo.Controls.Add(this.labelInfo);
      resources.ApplyResources(this.groupBoxInfo, "groupBoxInfo");
      this.groupBoxInfo.Name = "groupBoxInfo";
      this.groupBoxReport.Controls.Add(this.labelDescription);
      this.groupBoxReport.Controls.Add(this.linkLabel1);
      this.groupBoxReport.Controls.Add(this.checkBoxIncludeProject);
      this.groupBoxReport.Controls.Add(this.richTextBox1);
      resources.ApplyResources(this.groupBoxReport, "groupBoxReport");
      this.groupBoxReport.Name = "groupBoxReport";
      resources.ApplyResources(this.labelInfoDetails, "labelInfoDetails");
      this.labelInfoDetails.Name = "labelInfoDetails";
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
      resources.ApplyResources(this, "$this");
      this.Controls.Add(this.groupBoxReport);
      this.Controls.Add(this.groupBoxInfo);
      this.Controls.Add(this.labelNote);
      this.Controls.Add(this.labelMessage);
      this.Controls.Add(this.ButtonSend);
      this.Controls.Add(this.labelTitle);
      this.Controls.Add(this.ButtonClose);
      this.Controls.Add(this.pictureBoxError);
      this.Controls.Add(this.labelBackground);
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormError";
      this.TopMost = true;
      ((System.ComponentModel.ISupportInitialize)this.pictureBoxError).EndInit();
      ((System.ComponentModel.ISupportInitialize)this.groupBoxInfo).EndInit();
      this.groupBoxInfo.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)this.groupBoxReport).EndInit();
      this.groupBoxReport.ResumeLayout(false);
      this.groupBoxReport.PerformLayout();
      this.ResumeLayout(false);
    }
  }
}
