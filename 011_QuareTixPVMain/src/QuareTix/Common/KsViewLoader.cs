/*
 * Gates demo-version features on the registration state of one domain's KsModel and opens the
 * registration form. Each registration method builds a fresh KsPresenter over the shared model.
 * ShowRegDlg attaches a FormReg as that presenter's view, hands on the help callback and shows the
 * form only when unregistered. When registered, the demo checks return the caller's choice
 * unchanged. Otherwise they restrict it to a fixed climate list or to allowed module company ids,
 * showing a selection dialog or a message.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Lib.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PVSOL.Forms;
using QuareTix.PV.Main.Properties;

namespace QuareTix.Common
{
  public class KsViewLoader
  {
    public Alsavex_ShowHelp OnShowHelp { get; set; }

    /// <summary>
    /// Static, so it is created by the first loader and shared by every later one; each instance
    /// points OnShowHelp at it, and it opens the registration help topic.
    /// </summary>
    private static Alsavex_ShowHelp _showHelp;

    private KsModel _model { get; set; }

    public string Domain { get; set; }
    
    public KsViewLoader(string domain)
    {
      Domain = domain;
      _model = new KsModel(domain);
      if(_showHelp == null) _showHelp = new Alsavex_ShowHelp(delegate(object sender) {new ConfigController().ShowHelp(HelpIDs.Registrierung);} );
      OnShowHelp = _showHelp;
    }

    public List<string> GetRegInfo()
    {
      var registrationPresenter = new KsPresenter(_model);
      return registrationPresenter.GetRegInfo();
    }

    public void Reg()
    {
      var registrationPresenter = new KsPresenter(_model);
      registrationPresenter.REG();
    }

    /// <summary>
    /// Keys and values are the same data set names; a new dictionary is built on each call, so
    /// ShowDemoClimateDlg can add to it without the change lasting.
    /// </summary>
    public Dictionary<string, string> DemoClimateDict()
    {
      var dict = new Dictionary<string, string>()
      {
        {"2759_oslo.dat", "2759_oslo.dat"},
        {"5078_frankfurt.dat", "5078_frankfurt.dat"},
        {"5793_muenchen.dat", "5793_muenchen.dat"},
        {"8193_prag.dat", "8193_prag.dat"},
        {"9288_stockholm.dat", "9288_stockholm.dat"},
        {"Demo_Wattens.dat", "Demo_Wattens.dat"},
        {"Julian_Day_Kolbitz.dat", "Julian_Day_Kolbitz.dat"},
        {"Julian_Day_Raspenau.dat", "Julian_Day_Raspenau.dat"},
        {"Presolar_Automatik_ControllerAngepasst", "Presolar_Automatik_ControllerAngepasst" },
        {"Presolar_Automatik_Nachts", "Presolar_Automatik_Nachts"}
      };

      return dict;
    }

    public string ShowDemoClimateDlg(string selectedClimate, string startUpDir, KeyValuePair<string, string> defaultClimate)
    {
      bool isRegistered = _model.IsRegistered;
      if (isRegistered)
      {
        return selectedClimate;
      }
      else
      {
        var demoCliamtes = DemoClimateDict();
        // The caller's default climate is always selectable in demo mode; the ContainsKey check
        // keeps Add from throwing on a duplicate key.
        if (!demoCliamtes.ContainsKey(defaultClimate.Key))
        {
          demoCliamtes.Add(defaultClimate.Key, defaultClimate.Value);
        }

        // Only the file name is compared, so a listed demo climate passes from any folder without
        // the dialog, e.g. C:\x\5078_frankfurt.dat.
        string fileName = Path.GetFileName(selectedClimate);
        if (!demoCliamtes.ContainsKey(fileName))
        {
          FormDemoDataSetSelect fdlg = new FormDemoDataSetSelect(fileName, demoCliamtes,  Resources.RS_DemoClimate);
          if (fdlg.ShowDialog() == DialogResult.Cancel)
          {
            return null; 
          }
          else
          {
            fileName = fdlg.SelectedDataSet;
          }          
        }
        // The chosen name is resolved under startUpDir, not under the folder of selectedClimate;
        // null means the dialog was cancelled or the file does not exist there.
        var path = Path.Combine(startUpDir, fileName);
        return File.Exists(path) ? path : null;

      }
    }

    public bool ShowDemoPvModuleDlg(Guid companyId, Guid[] allowedId)
    {
      bool isRegistered = _model.IsRegistered;
      if (isRegistered)
      {
        return true;
      }
      else
      {
        // Unregistered users may only use modules whose company id appears in allowedId.
        if (!allowedId.Contains(companyId))
        {
          MessageBox.Show(Resources.RS_PVModuleDemoInfo);
          return false;
        }
        return true;
      }
    }



    public bool ShowNotAvailableDlg()
    {
      bool isRegistered = _model.IsRegistered;
      if (!isRegistered)
      {
        MessageBox.Show(Resources.rs_DieseFunktionIstInDerDemoversionNichtVerfuegbar);
      }
      return isRegistered;
    }

    public void ShowRegDlg()
    {
      var registrationPresenter = new KsPresenter(_model);
      if (registrationPresenter.Model.IsRegistered)
      {
        return;
      }
      var registrationForm = new FormReg(registrationPresenter);
      // The company image is optional; if the file is absent, the picture box stays empty.
      if (File.Exists(ConfigInfo.ImageCompanyPath))
      {
        registrationForm.CompanyImage = new Bitmap(ConfigInfo.ImageCompanyPath);
      }
      registrationForm.OnShowHelp = OnShowHelp;
      registrationForm.HideBuyNowButton();
      // The view must be set before ShowDlgIfNotRegistered, which calls it without a null check.
      registrationPresenter.View = registrationForm;
      registrationPresenter.ShowDlgIfNotRegistered();
    }
  }
}
