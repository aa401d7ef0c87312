/*
 * Mediates between a registration model and an optional form view: the registration and info
 * actions close the view if one is attached, and registration then defers to the model.
 */
using System.Collections.Generic;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;

namespace QuareTix.Lib.Forms
{
  internal class KsPresenter : IKSPresenter
  {
    public IFormReg View { get; set; }

    private IKsModel _model;

    public KsPresenter(IKsModel model)
    {
      Model = model;
    }

    public IKsModel Model
    {
      get { return _model; }
      set { _model = value; }
    }

    public void ShowDlgIfNotRegistered()
    {
      // Reads View without a null check, so a view must be attached before calling this.
      if (!Model.IsRegistered)
      {
        View.ShowDlg();
      }
    }


    public void REG()
    {
      // View is null when the presenter runs without a form, as in KsViewLoader.Reg, so the
      // model's dialog is then shown directly.
      if (View != null)
      {
        View.CloseDlg();
      }
      Model.ShowRegDialog();
    }

    public List<string> GetRegInfo()
    {
      return Model.RegInfo();
    }

    public void SHD()
    {
      if (View != null)
      {
        View.CloseDlg();
      }
    }

    public void BuyNow()
    {
      WebFunctions.OpenUrl(Resources.RS_Onlineshop);
    }
  }
}
