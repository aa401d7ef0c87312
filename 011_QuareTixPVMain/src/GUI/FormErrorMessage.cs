/*
 * Read-only message dialog with a caller-given title, closed by OK.
 */
namespace QuareTix.PV.Main.GUI
{
  using System;

  public partial class FormErrorMessage
  {
    /// <summary>
    /// FormError passes the exception report and a title, then disposes the form after ShowDialog.
    /// </summary>
    public FormErrorMessage(string message, string title)
    {
      this.InitializeComponent();
      QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

      this.Text = title;
      this.fehler.Text = message;
      this.ButtonOK.Focus();
    }

    private void Button1_Click(object sender, EventArgs e)
    {
      this.Close();
    }
  }
}
