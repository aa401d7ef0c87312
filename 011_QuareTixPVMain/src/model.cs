/*
 * Keeps all project data in one shared ModelClass instance made of submodels, which the private
 * constructor creates empty. NewProject swaps in a fresh instance and fills it from the
 * new-project template, the configured country and climate file, and the user's default archive,
 * with Load.Synchronise off while it loads. Setting FileName to a project file also updates the
 * saved list of recent projects. PvsolWrapper forwards dialog, economy, roof and setup calls to
 * PvsolDllWrapper, passing most texts and paths as StringBuilders built by Wrap.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Model.Economy.EconomyPVSOL;
using QuareTix.PV.Main.EconomyOffGrid;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.BackUpGenerator;
using System.Text;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Results;
using QuareTix.PV.Main.Visual3D;
using System.Collections.Generic;

using QuareTix.PV.Main.Serialization;
using System.IO;

namespace QuareTix.PV.Main
{
  
  [Serializable]
  public class ModelClass
  {
    /// <summary>
    /// Created on the first read of Instance and replaced by NewProject, so code that keeps an old
    /// reference keeps the old project's data.
    /// </summary>
    private static ModelClass instance;

    /// <summary>
    /// After any set this is never null, because the setter turns null into an empty string.
    /// </summary>
    private string fileName;
    public SystemTypeInfo SystemData;
    public ProjectdataModel ProjectData;
    public MeteoModel Meteo;
    public PvGeneratorModel PVModule;
    public EconomyModel EconomyModel;
    public EconomyOffGridModel EconomyOffGridModel;
    public InverterModel InverterData;
    public BatterySystemModel BatterySystem;
    public CableModel KabelData;
    public VerbrauchModel VerbrauchData;
    public ZusatzgeneratorModel ZusatzgeneratorData;
    public ClusterkonfigurationModel Clusterkonfiguration;
    public ResultModel Result;
    public ProductionTariffList ProductionTariffList;
    public DemandTariffModel DemandTariffModel;
    public ACNetzModel ACNetz;
    public Visual3DModel Visual3DModel;


    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    private ModelClass()
    {
      this.SystemData = new SystemTypeInfo();
      this.ProjectData = new ProjectdataModel();
      this.Meteo = new MeteoModel();
      this.ACNetz = new ACNetzModel();
      this.VerbrauchData = new VerbrauchModel();
      this.PVModule = new PvGeneratorModel();
      // PVModule must be created first, because InverterData is built with the ID of the area at
      // index 0 of Modulfelder.
      this.InverterData = new InverterModel(PVModule.Modulfelder[0].ModulfeldId);
      this.KabelData = new CableModel();
      this.BatterySystem = new BatterySystemModel();
      this.EconomyModel = new EconomyModel();
      this.Result = new ResultModel();
      this.ZusatzgeneratorData = new ZusatzgeneratorModel();
      this.Clusterkonfiguration = new ClusterkonfigurationModel();
      this.EconomyOffGridModel = new EconomyOffGridModel();
      this.DemandTariffModel = new DemandTariffModel();
      this.ProductionTariffList = new ProductionTariffList();
      this.Visual3DModel = new Visual3DModel();
    }

    // This is the method to see how many instances, if only one 
    // can exist, use to call the Instance of the Class.
    public static ModelClass Instance
    {
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
      get
      {
        if (instance == null)
        {
          instance = new ModelClass();
        }
        return instance;
      }
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public static void NewProject()
    {
      // The instance is replaced before anything is loaded, so the Instance reads further down
      // already return the new project.
      instance = new ModelClass();
      // Synchronise stays false through the template and default loading and is set back to true
      // only after both try blocks have finished.
      Load.Synchronise = false;
      Load.LoadNewProjectTemplate();

      try
      {
        // Country and climate presets apply only when the new-project settings are initialised,
        // and the same country goes to both the plant site and the customer address.
        if (Main.ProgramConfiguration.IniObj.Instance.ProjectNew.IsInitialised)
        {
          instance.ProjectData.AnlagenStandort.Country.Value = Main.ProgramConfiguration.IniObj.Instance.ProjectNew.Country;
          instance.ProjectData.KundenAdresse.Country.Value = Main.ProgramConfiguration.IniObj.Instance.ProjectNew.Country;
          // A climate file that does not exist is skipped, so the template's meteo data stays in
          // place.
          if (System.IO.File.Exists(Main.ProgramConfiguration.IniObj.Instance.ProjectNew.ClimateData))
          {
            Load.LoadMeteoData(Instance.Meteo, Main.ProgramConfiguration.IniObj.Instance.ProjectNew.ClimateData);
          }

          try
          {

            // The user default values (defaults archive) over the new project.
            Serializer.LoadProjekt(instance);
          }
          catch (Exception)
          {
            // If only the defaults archive fails, the country and climate settings already applied
            // are kept.
            MessageBox.Show(Resources.RS_Standardwerte_nicht_geladen);
          }
        }
      }
      catch (Exception)
      {
        // Any other failure in the preset block, such as reading the configuration, is reported
        // and not rethrown.
        MessageBox.Show(Resources.RS_ResetOptionsPlease);
      }

      Load.Synchronise = true;
      // Both recalculations are skipped while the 3D model is flagged LeereAnlage.
      if (!Instance.Visual3DModel.LeereAnlage)
      {
        QuareTix.PV.Main.Inverter.NECTemperaturesReader.CalculateNecTemperatures();
        QuareTix.PV.Main.Inverter.DimensionierungsfaktorBerechnen.Recalculate();
      }
    }

    public string FileName
    {
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
      get { return fileName; }
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
      set
      {
        fileName = value;
        // Only names that end in the project file extension go into the recent list.
        if (fileName == null)
          fileName = "";
        else
          if (fileName.EndsWith(Main.ProgramConfiguration.IniObj.Instance.StringLocations.ProjectFileExtensionWithoutDot))
          {
        // The name is moved to the front and not added twice: with the list [A, B], setting B
        // gives [B, A].
        var recents = Main.ProgramConfiguration.IniObj.Instance.RecentProjects;

        //remove old entry if existing
        if (recents.Contains(fileName))
          recents.Remove(fileName);

        recents.Insert(0, fileName);

        // The list is capped at 14 entries, so with 15 entries after the insert, RemoveRange(14,
        // 1) drops the oldest one.
        if (recents.Count > 14)
              recents.RemoveRange(14, recents.Count - 14);
        // The configuration is saved on every set of a matching name, even when the list order did
        // not change.
        Main.ProgramConfiguration.IniObj.Instance.Save();
          }
      }

    }
    /// <summary>Module voltages at the check points of the wiring limits (module and area chosen by the caller).</summary>
    public ModulUndElementCalculator PvFieldData
    {
      // Returns the calculator's shared instance, not data held in this model.
      get { return ModulUndElementCalculator.Instance; }
    }

    /// <summary>The module areas of the current project.</summary>
    public static ModuleAreaList MyDBData
    {
      // Because it goes through Instance, reading this creates a model if none exists yet.
      get { return Instance.PVModule.Modulfelder; }
    }

    /// <summary>Folder of the photo plan inside a project archive.</summary>
    public string PhotoplanSubDir
    {
      get { return "Photoplan"; }
    }

    /// <summary>Puts the user's default values of the AC grid into the given model.</summary>
    public void SetStandardParam(ACNetzModel acNetz)
    {
      // Reads the stored default project through Serializer.GetProject and loads only its AC grid
      // part into acNetz.
      Load.LoadAcNetz(Serializer.GetProject(), acNetz);
    }

    /// <summary>Stores the given AC grid values as the user's defaults, which SetStandardParam reads back.</summary>
    public void ReCalcNetz(ACNetzModel acNetz)
    {
      DefaultValuesWriter.SaveAcGridDefaults(acNetz);
    }

    /// <summary>The report settings of the project.</summary>
    public void SaveReportSettings(QuareTix.PV.Main.Presentation.ReportModel reportSettings)
    {
      // The settings are kept on Result, so they go with the result data of this instance.
      this.Result.ReportConfig = reportSettings;
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public List< Guid > UsedTariffs()
    {
      // The demand tariff ID comes first, then the production tariff IDs in list order. Duplicates
      // are not removed, so two production tariffs give three IDs.
      List<Guid> tariffs = new List<Guid>();
      
      //Demand tariff
      tariffs.Add(DemandTariffModel.ID);

      foreach (ProductionTariffModel ptm in this.ProductionTariffList.ProductionTariffModels)
      {
        tariffs.Add(ptm.ID);
      }

      return tariffs;
    }
  }

  public class PvsolWrapper
  {
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public void VerbraucherDialogStarten(string inputData, bool isEinzelverbraucher)
    {
      // Besides inputData, the dialog gets the consumption database folder, the user consumption
      // folder and the project's meteo file, while the flag is passed on unchanged.
      QuareTix.PV.Calculation.PvsolDllWrapper.VerbraucherDialogAufrufen(this.Wrap(inputData),
      this.Wrap(Main.ProgramConfiguration.ConfigInfo.DbConsumptionDir),
      this.Wrap(Main.ProgramConfiguration.ConfigInfo.ConsumptionUserDir),
      this.Wrap(ModelClass.Instance.Meteo.GetMeteoFile),
      isEinzelverbraucher
      );
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public void LastgangDialogStarten()
    {
      QuareTix.PV.Calculation.PvsolDllWrapper.LastgangDialogAufrufen(this.Wrap(Main.ProgramConfiguration.ConfigInfo.DbConsumptionDir), this.Wrap(Main.ProgramConfiguration.ConfigInfo.ConsumptionUserDir));
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public int ShowEconomyDialog()
    {
      // This is the dialog variant, which also gets the project path and the additional user
      // folder, and the DLL's int result is returned unchanged.
      return QuareTix.PV.Calculation.PvsolDllWrapper.StartEconomyCalculation_NET(Wrap(Main.ProgramConfiguration.ConfigInfo.EconomyZipPath), Wrap(Main.ProgramConfiguration.ConfigInfo.ProjectPath), Wrap(Main.ProgramConfiguration.ConfigInfo.AdditionalUserDir));
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public int CalculateEconomy()
    {
      // This is the variant without a GUI, which needs only the economy zip path.
      return QuareTix.PV.Calculation.PvsolDllWrapper.StartEconomyCalculation_NET_OhneGui(Wrap(Main.ProgramConfiguration.ConfigInfo.EconomyZipPath));
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public bool ShowRoofDialog()
    {
      // Both roof calls use the same temporary roof path, so RoofPicture exports whatever is
      // stored there.
      return QuareTix.PV.Calculation.PvsolDllWrapper.ShowRoofDialog(Wrap(Main.ProgramConfiguration.ConfigInfo.RoofTempPath));
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public void RoofPicture(string imageFilename)
    {
      PvsolDllWrapper.Export2dRoofAsBmp(Wrap(Main.ProgramConfiguration.ConfigInfo.RoofTempPath), Wrap(imageFilename));
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    private StringBuilder Wrap(string param)
    {
      // The initial capacity is 1000. A longer string still fits, because the builder grows to the
      // string's length, and null gives an empty builder.
      return new StringBuilder(param, 1000);
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public void InitializeDll()
    {
      // The help file is set before the language.
      QuareTix.PV.Calculation.PvsolDllWrapper.SetHelpFile(this.Wrap(Main.ProgramConfiguration.ConfigInfo.HelpPath));
      // This is the three-letter code of the UI culture, for example "DEU" for German.
      string isoLanguageName = System.Threading.Thread.CurrentThread.CurrentUICulture.ThreeLetterISOLanguageName;

      //in .Net there are two values for Portuguese. Portugal (POR) and Brazil (PTB)
      if (isoLanguageName.Equals("POR", StringComparison.OrdinalIgnoreCase))
      {
        //Use the Brasilian values, because only the values for Portugal are stored in the ini file.
        isoLanguageName = "PTB";
      }
      // This is built directly and not through Wrap, so the buffer has the default capacity and
      // not 1000.
      QuareTix.PV.Calculation.PvsolDllWrapper.SetLanguage_NET(new StringBuilder(isoLanguageName));
    }
    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public void SetMaxAnzahlModule(int maxAnzahl)
    {
      // The maximum is passed on without any range check here.
      QuareTix.PV.Calculation.PvsolDllWrapper.SetMaxCountPVModules(maxAnzahl);
    }

    [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
    public void SetUnitSystem(int system)
    {
      // The unit-system number is passed on as given.
      QuareTix.PV.Calculation.PvsolDllWrapper.SetPhysUnitsSet(system);
    }
  }
}
