namespace QuareTix.PV.Main.GUI
{
  public partial class FormErrorMessage : System.Windows.Forms.Form
  {
    private System.ComponentModel.IContainer components;
    private System.Windows.Forms.Button ButtonOK;
    private System.Windows.Forms.TextBox fehler;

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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormErrorMessage));
      this.ButtonOK = new System.Windows.Forms.Button();
      this.fehler = new System.Windows.Forms.TextBox();
      this.SuspendLayout();
      resources.ApplyResources(this.ButtonOK, "ButtonOK");
      this.ButtonOK.Name = "ButtonOK";
      this.ButtonOK.UseVisualStyleBackColor = true;
      this.ButtonOK.Click += new System.EventHandler(this.Button1_Click);
      resources.ApplyResources(this.fehler, "fehler");
      this.fehler.BackColor = System.Drawing.Color.White;
      this.fehler.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
      this.fehler.Name = "fehler";
      this.fehler.ReadOnly = true;
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
      resources.ApplyResources(this, "$this");
      this.Controls.Add(this.fehler);
      this.Controls.Add(this.ButtonOK);
      this.Name = "FormErrorMessage";
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
      this.TopMost = true;
      this.ResumeLayout(false);
      this.PerformLayout();
    }
  }
}
