/*
 * Shows the progress of a file download in a window. The two public handlers have the signatures
 * of the System.Net download progress and completion events, so a caller can attach them to a
 * download. Progress updates the labels and the bar, and completion closes the window with OK. The
 * start time is taken in the constructor, so the elapsed time, speed and remaining-time values all
 * count from the moment the form is built. After the dialog returns, IsCanceled tells the caller
 * whether the user aborted or the download failed.
 */
namespace QuareTix.PV.Main.Updater
{
  using System;
  using System.ComponentModel;
  using System.Net;
  using System.Windows.Forms;
  using Common;

  using Properties;


  /// <summary>
  /// Fenster zur Update-Anzeige
  /// </summary>
  public partial class FormDownloadProgress : Form, IFormDownloadProgress
  {
    private readonly DateTime start;

    private bool isCanceled;

    /// <remarks />
    public FormDownloadProgress()
    {
      InitializeComponent();
      //Gui Config
      QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

      // The bar is set to 0 to 100 so that ProgressPercentage can be assigned to it directly.
      ultraProgressBar.Minimum = 0;
      ultraProgressBar.Maximum = 100;

      start = DateTime.Now;
      // Empties the value labels so they stay blank until the first progress event arrives.
      labelActualValue2.Text = "";
      labelRunningTime2.Text = "";
      labelRecTimeRemaining2.Text = "";
      labelSpeed2.Text = "";
    }

    /// <remarks />
    public bool IsCanceled
    
    {
      get { return isCanceled; }
    }

    /// <remarks />
    public void DownloadFileCompleted(object sender, AsyncCompletedEventArgs e)
    {
      // On an error the message is shown and the download counts as cancelled. The dialog still
      // closes with OK, so callers must check IsCanceled and not the DialogResult.
      if (e.Error != null)
      {
        MessageBox.Show(e.Error.Message);
        isCanceled = true;
      }

      DialogResult = DialogResult.OK;

      // A download that completes without error clears any cancel flag set earlier by the button.
      if (e.Error == null)
        isCanceled = false;
    }

    /// <remarks />
    public void DownloadProgressCallback(object sender, DownloadProgressChangedEventArgs e)
    {
      // Divides by 1000, so the sizes are shown in thousands of bytes.
      labelActualValue2.Text = string.Format(Resources.RS_DownloadProgress, e.BytesReceived / 1000, e.TotalBytesToReceive / 1000, e.ProgressPercentage);

      TimeSpan elapsed = DateTime.Now - start;
      labelRunningTime2.Text =
        string.Format(Resources.RS_DownloadFortschrittLaufzeit, elapsed.Hours.ToString().PadLeft(2, '0'), elapsed.Minutes.ToString().PadLeft(2, '0'), elapsed.Seconds.ToString().PadLeft(2, '0'));

      // Bytes per millisecond, which is the same as thousands of bytes per second.
      labelSpeed2.Text = string.Format(Resources.RS_DownloadGeschwindigkeit, (Math.Round(e.BytesReceived / elapsed.TotalMilliseconds)));

      // Scales the elapsed time by total/received. For example, 20 s elapsed with 250 of 1000
      // received gives 80 s expected, which leaves 60 s, shown as 00:01:00.
      double expected = (elapsed.TotalSeconds * e.TotalBytesToReceive.ToDouble()) / e.BytesReceived.ToDouble();
      int remaining = (expected - elapsed.TotalSeconds).Round(0).ToInt();

      if (remaining < 0)
        remaining = 0;

      TimeSpan t = TimeSpan.FromSeconds(remaining);
      labelRecTimeRemaining2.Text =
        string.Format(Resources.RS_DownloadFortschrittVerbleibend, t.Hours.ToString().PadLeft(2, '0'), t.Minutes.ToString().PadLeft(2, '0'), t.Seconds.ToString().PadLeft(2, '0'));

      ultraProgressBar.Value = e.ProgressPercentage;
      // The net value stays at ProgressPercentage. The guard keeps the temporary decrement at 1 or
      // more.
      if (e.ProgressPercentage > 1)
      {
        ultraProgressBar.Value = ultraProgressBar.Value - 1; // um die Animation zu beschleunigen
        ultraProgressBar.Value = ultraProgressBar.Value + 1;
      }
    
    }

    /// <summary>
    /// Abort replaces the Ignore result set in the designer, which closes the modal dialog.
    /// </summary>
    private void buttonCancel_Click(object sender, EventArgs e)
    {
      isCanceled = true;
      DialogResult = DialogResult.Abort;
    }

    #region IFormProgressbar Members

    /// <summary>
    /// The explicit interface members forward to the Form methods, so callers can use the form
    /// through the interface.
    /// </summary>
    DialogResult IFormDownloadProgress.ShowDialog()
    {
      return ShowDialog();
    }

    void IFormDownloadProgress.Hide()
    {
      Hide();
    }

    void IFormDownloadProgress.Close()
    {
      Close();
    }

    void IFormDownloadProgress.Activate()
    {
      Activate();
    }

    #endregion
  }
}
