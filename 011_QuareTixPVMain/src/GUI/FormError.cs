/*
 * Error dialog: the caller sets ExceptionReport, shows it, then reads Send, IncludeProject and
 * ExtraText after it closes; the link shows the report in a FormErrorMessage.
 */
namespace QuareTix.PV.Main.GUI
{
  using System;
  using System.Windows.Forms;

  using QuareTix.PV.Main.ProgramConfiguration;

  public partial class FormError
  {
    public FormError()
    {
      this.InitializeComponent();
      QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

      this.Text = ProgramInfo.ProgrammNameVersionRelease;
      this.ShowIcon = true;
      this.richTextBox1.Text = QuareTix.PV.Main.Properties.Resources.RS_WieFehlerKam;
      this.ButtonClose.Focus();
    }

    public string ExceptionReport { get; set; }

    public string ExtraText
    {
      get
      {
        // Null while the box still holds the prompt text set by the constructor, so an untouched
        // prompt is not returned as user text.
        return this.richTextBox1.Text != QuareTix.PV.Main.Properties.Resources.RS_WieFehlerKam ? this.richTextBox1.Text : null;
      }
    }

    public bool IncludeProject
    {
      get
      {
        return this.checkBoxIncludeProject.Checked;
      }
    }

    public bool Send { get; private set; }

    private void Button1_Click(object sender, EventArgs e)
    {
      this.Close();
    }

    private void ButtonSend_Click(object sender, EventArgs e)
    {
      // Set before closing so the caller can read it afterwards; the close button leaves it false.
      this.Send = true;
      this.Close();
    }

    private void LinkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
    {
      var error = new FormErrorMessage(this.ExceptionReport, this.Text + @" - " + QuareTix.PV.Main.Properties.Resources.RS_Fehler);
      error.ShowDialog();
      error.Dispose();
    }

    private void Richtextbox1_Enter(object sender, EventArgs e)
    {
      // Selecting all lets typing replace the prompt at once.
      this.richTextBox1.SelectAll();
    }
  }
}
