/*
 * Tells the user about an update and lets them accept it with OK or dismiss it with Cancel.
 * Callers fill the dialog only through write-only properties: a type message, info text, or a
 * clickable URL that replaces the text. IsInfoDlg turns it into a notice that has only a close
 * button. A click on the help button and a help request (F1) both invoke the OnShowHelp delegate
 * when one is set.
 */
namespace QuareTix.PV.Main.Updater
{
  using System;
  using System.Diagnostics;
  using System.Windows.Forms;
  using ProgramConfiguration;
  using Contracts;
   
  public partial class FormUpdateDialog : Form, IFormUpdateDialog
  {
    /// <remarks />
    public FormUpdateDialog()
    {
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
      //Gui Config
      QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

      // Clears the info text from the resources, so the label stays empty unless the caller sets
      // it.
      UpdateInfo = string.Empty;
      labelUpdateInfo.Dock = DockStyle.Fill;
      this.labelUpdateInfo.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
    }

    /// <remarks />
    public string UpdateTypeMessage
    {
      set { labelUpdateTypeMessage.Text = value; }
    }

    /// <remarks />
    public string UpdateInfo
    {
      set { labelUpdateInfo.Text = value; }
    }

    /// <remarks />
    public string InfoUrl
    {
      set
      {
        // Swaps the plain info label for the link label.
        labelUpdateInfo.Visible = false;
        this.linkLabelUrl.Visible = true;
        this.linkLabelUrl.Anchor = AnchorStyles.Top | AnchorStyles.Left;
        this.linkLabelUrl.Text = value;
        // The link covers the whole text, and its LinkData holds the URL that the click handler
        // opens. The value must not be null, because its Length is read.
        this.linkLabelUrl.Links.Add(0, value.Length, value);
      }
    }

    /// <remarks />
    public bool IsInfoDlg
    {
      set
      {
        // Whatever value is assigned, the cancel button is relabelled and re-anchored. Only the
        // Update button's visibility depends on the value.
        buttonUpdate.Visible = !value;
        buttonCancel.Text = Properties.Resources.RS_Schliessen;
        buttonCancel.Anchor = AnchorStyles.Left | AnchorStyles.Right;
      }
    }

    public AlsavexShowHelp OnShowHelp { get; set; }

    private void buttonHelp_Click(object sender, EventArgs e)
    {
      if (OnShowHelp != null)
        OnShowHelp(this);
    }

    private void buttonHelp_HelpRequested(object sender, HelpEventArgs hlpevent)
    {
      if (OnShowHelp != null)
        OnShowHelp(this);
    }

    private void linkLabelUrl_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
    {
      // Opens the URL stored in the link through Process.Start.
      Process.Start(e.Link.LinkData.ToString());
    }

    DialogResult IFormUpdateDialog.ShowDialog()
    {
      return ShowDialog();
    }
  }
}
