/*
 * Registration dialog that forwards its button clicks to the presenter passed to its constructor
 * and its help requests to the OnShowHelp callback. The presenter drives it through ShowDlg, which
 * shows it modally, and through CloseDlg.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.IoC;
using Infragistics.Win;
using Infragistics.Win.Misc;

namespace QuareTix.Lib.Forms
{
  public partial class FormReg : Form, IFormReg
  {
    private readonly IKSPresenter _presenter;

    public FormReg(IKSPresenter iKSPresenter)
    {
      InitializeComponent();
      GuiConfig.Instance.ConfigureControls(this);
      _presenter = iKSPresenter;
      BringToFront();
      btnREG.Appearance.TextHAlign = HAlign.Center;
      btnRegInfo.Appearance.TextHAlign = HAlign.Center;
      btnBuyNow.Appearance.TextHAlign = HAlign.Center;
    }


    public void HideBuyNowButton()
    {
    }

    public System.Drawing.Bitmap CompanyImage
    {
      set { pCompany.Image = value; }
    }

    public Alsavex_ShowHelp OnShowHelp
    {
      get { return _OnShowHelp; }
      set { _OnShowHelp = value; }
    }

    public void ShowDlg()
    {

      // Blocks the caller until CloseDlg runs or the user closes the form.
      ShowDialog();
    }

    public void CloseDlg()
    {
      Close();
    }



    private void btnRegInfo_Click(object sender, EventArgs e)
    {
      _presenter.SHD();
    }

    private void btnREG_Click(object sender, EventArgs e)
    {
      // The form is TopMost; clearing this first keeps it from covering the registration dialog
      // the presenter opens next.
      TopMost = false;
      _presenter.REG();
    }

    private void FormReg_HelpRequested(object sender, HelpEventArgs e)
    {
      TopMost = false;
      // F1 and the title-bar help button run the same callback, and only when one has been
      // assigned.
      if (OnShowHelp != null) OnShowHelp(this);
    }

    private void FormReg_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
    {
      TopMost = false;
      if (OnShowHelp != null) OnShowHelp(this);
    }

    private void btnBuyNow_Click(object sender, EventArgs e)
    {
      _presenter.BuyNow();
    }

    private void FormReg_Load(object sender, EventArgs e)
    {
      BringToFront();
    }
  }
}
