/*
 * Builds a printable report of a solar system project from the shared ModelClass singleton and the
 * ReportDataObject passed in, and writes it row by row into a ReportTable that PrintModule then
 * renders with the report template. StartReport calls createReport, which runs the section
 * builders in a fixed order, so the order of Table calls is the page order of the report. Each
 * section first checks its switch in the report configuration through ShowInReport, and often also
 * system flags such as off-grid, battery or consumption. The module and inverter data sheets share
 * the module and itt fields, which are set for each group before the helpers read them. Any
 * exception while building is logged, and the report is then marked unavailable and not printed.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Drawing;
using System.Data;
using System.ComponentModel;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Economy;
using QuareTix.PV.Main.EconomyOffGrid;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.ViewModels;
using QuareTix.Common;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.Common.Logger;

namespace QuareTix.PV.Main.Presentation
{
  public class ReportWriter : IDisposable
  {
    private readonly IAlsavexLogger log;

    /// <summary>
    /// Receives the finished table in StartReport and is the only resource released by Dispose.
    /// </summary>
    private PrintModule printModule;
    /// <summary>
    /// Holds the images, data tables and economy values prepared by the caller; sections read from
    /// it but do not build it.
    /// </summary>
    private ReportDataObject Data { get; set; }
    /// <summary>
    /// Accumulates every title, row, image and variable in call order; it is filled completely
    /// before it is handed to the print module.
    /// </summary>
    private readonly ReportTable Table;
    /// <summary>
    /// Inverter whose data sheet is being written; addInverterInfos sets it before each call to the
    /// inverter helper methods, which read it without taking a parameter.
    /// </summary>
    private InverterWrapper itt;
    /// <summary>
    /// PV module whose data sheet is being written; addModuleTable sets it before each group, and
    /// getModuleValue, getModuleProperty and getModuleUnit all depend on it.
    /// </summary>
    private Products_PVModule module;

    /// <summary>
    /// The handle is passed through to the print module unchanged; the project title is read once
    /// here, so later title changes do not reach the print module's project name.
    /// </summary>
    public ReportWriter(IntPtr handle, ReportDataObject aData)
    {
      // The trial flag comes from the registration state of the PV domain and is stored on the
      // print module; the watermark variables are set separately in createVariables.
      bool isTrial = !new KsModel(ProgramInfo.DomainPv).IsRegistered;
      printModule = new PrintModule
      {
        Dir = ConfigInfo.UserProjectsDir,
        TempDir = Path.GetTempPath(),
        Handle = handle,
        DesignTemplate = ConfigInfo.ReportPath,
        Projektname = ModelClass.Instance.ProjectData.Projekttitel.Value,
        Language = Thread.CurrentThread.CurrentUICulture.ThreeLetterISOLanguageName,
        IsTrial = isTrial
      };
      // An empty project title is replaced by the localized default title, so the print module
      // never gets a blank project name.
      if (printModule.Projektname.IsEmpty())
        printModule.Projektname = Properties.Resources.RS_Projekttitel;
      
      Data = aData;
      Table = new ReportTable();

      log = AlsavexLoggingConfiguration.GetLogger<ReportWriter>();
    }

    /// <summary>
    /// Read from the singleton on every access rather than cached, so all sections see the
    /// configuration current at the time they run.
    /// </summary>
    private ReportModel ReportConfig
    {
      get { return ModelClass.Instance.Result.ReportConfig; }
    }

    /// <summary>
    /// Looks up the configuration item for the given section id and returns its show flag; every
    /// optional section and image is gated through this.
    /// </summary>
    private bool ShowInReport(Guid a)
    {
      return ReportConfig.GetItem(a).ShowInReport;
    }

    /// <summary>
    /// The availability flag is written before printing, so a failed build leaves ReportAvailable
    /// false and sends the collected errors instead of opening the print module.
    /// </summary>
    public void StartReport(ReportMode reportMode)
    {
      ReportConfig.ReportAvailable = createReport();
      if (!ReportConfig.ReportAvailable)
      {
        ErrorController.Instance.CollectErrorsAndSend();
      }
      else printModule.StartReport(Table, reportMode);
    }

    /// <summary>
    /// Runs the sections in page order: title variables, overview, system setup, simulation
    /// results, energy balance, economy, data sheets, plans and screenshots. An exception in any
    /// step stops the rest and returns false, so a partly filled table is never printed.
    /// </summary>
    private bool createReport()
    {
      try
      {
        createReportTitle();
        createVariables();
        createSystemSetup();
        addOverviewAreas();
        createOverview();
        createEconomy();
        createExecution();
        createInfo();
        createPhotoplan();

        return true;
      }
      catch (Exception e)
      {
        // Only the message and exception are logged; the caller reacts to the false result through
        // the error controller.
        log.Error(e.Message, e);
        return false;
      }
    }

    /// <summary>
    /// Each screenshot group gets a subtitle, then every image with its caption; cable plan
    /// screenshots are skipped here because createInfo prints them in its own section.
    /// </summary>
    private void createPhotoplan()
    {
      if (!ShowInReport(ReportConfig.Screenshots)) return;

      Table.Umbruch();
      foreach (ScreenShotsPerTitle screenshotPT in ModelClass.Instance.Visual3DModel.ScreenShotsProjBericht)
      {
        if (screenshotPT.Title.Equals(Properties.Resources.RS_Kabelplan)) continue;
        Table.Zwischentitel(screenshotPT.Title);
        foreach (ScreenShot screenshot in screenshotPT.ScreenShots)
        {
          // The bitmap is loaded from disk for each screenshot, so a missing file throws and
          // aborts the whole report through createReport.
          Table.Bild(new Bitmap(screenshot.FilePath));
          Table.Abbildungstext(string.Format(Properties.Resources.RS_Abbildung, screenshot.Description));
        }
      }
    }

    /// <summary>
    /// Writes the appendix plans: photo previews, roof plans, the circuit diagram and cable plan
    /// screenshots, each starting on a new page and rotated by 270 degrees.
    /// </summary>
    private void createInfo()
    {
      // If none of photo plan, roof plan appendix and circuit diagram is enabled, a placeholder
      // text and an empty plan image are written; the cable plan switch is not part of this check.
      if (!ShowInReport(ReportConfig.Photoplan) && !ShowInReport(ReportConfig.DachplanImAnhang) &&
        !ShowInReport(ReportConfig.Schaltplan))
      {
        Table.PlanText(Properties.Resources.RS_DieseRubrikEnthaeltKeineDaten);
        Table.PlanBild(null, false);
      }

      if (ShowInReport(ReportConfig.Photoplan))
      {
        foreach (KeyValuePair<Guid, Bitmap> keyValuePair in Data.PhotoplanBilder)
        {
          Table.Umbruch();
          Table.PlanText(string.Format("{0} {1}: {2}", Properties.Resources.RS_Foto_Vorschau, Properties.Resources.RS_Von, getAreaName(keyValuePair.Key)));
          // The photo preview bitmap from Data is rotated in place, not copied, before scaling.
          keyValuePair.Value.RotateFlip(RotateFlipType.Rotate270FlipNone);
          Table.PlanBild(scaleImage(keyValuePair.Value), true);
        }
      }

      if (ShowInReport(ReportConfig.DachplanImAnhang))
      {
        foreach (KeyValuePair<Guid, Bitmap> keyValuePair in Data.DachplanBilder)
        {
          Table.Umbruch();
          Table.PlanText(string.Format("{0} {1}: {2}", Properties.Resources.RS_Dachansicht, Properties.Resources.RS_Von, getAreaName(keyValuePair.Key)));
          // A copy is rotated here, so the roof plan bitmaps in Data stay unrotated; the same
          // bitmaps are printed unrotated next to the module areas earlier in the report.
          var bitmap = new Bitmap(keyValuePair.Value);
          bitmap.RotateFlip(RotateFlipType.Rotate270FlipNone);
          Table.PlanBild(scaleImage(bitmap), true);
          bitmap.Dispose();
        }
      }

      if (ShowInReport(ReportConfig.Schaltplan))
      {
        Table.Umbruch();
        Table.PlanText(Properties.Resources.RS_Schaltplan);
        // The circuit diagram is rotated in place and passed without scaling, unlike the other
        // plans.
        Data.Schaltplan.RotateFlip(RotateFlipType.Rotate270FlipNone);
        Table.PlanBild(Data.Schaltplan, false);
      }

      if (ShowInReport(ReportConfig.Kabelplan))
      {
        // Looks up the screenshot group with the cable plan title; when there is none the method
        // ends, because this is the last section.
        var ccc = ModelClass.Instance.Visual3DModel.ScreenShotsProjBericht.ScreenShotsForTitle(Properties.Resources.RS_Kabelplan);
        if (ccc == null) return;
        Table.Umbruch();
        foreach (var screenshotpro in ccc.ScreenShots)
        {
          // Each cable plan image is loaded from its file, rotated, scaled and released after the
          // table has received the scaled copy.
          var bitmap = new Bitmap(screenshotpro.FilePath);
          bitmap.RotateFlip(RotateFlipType.Rotate270FlipNone);
          Table.PlanText(screenshotpro.Description);
          Table.PlanBild(scaleImage(bitmap), true);
          bitmap.Dispose();
        }
      }
    }

    /// <summary>
    /// Scales an image so that its width fits 555 and its height fits 843.6 while keeping the
    /// aspect ratio; the larger of the two ratios decides. Example: 1687 x 1110 gives 3.04 and
    /// 1.32, so the factor is 3.04 and the result is 555 x 365. A factor below 1 enlarges the
    /// image.
    /// </summary>
    private Bitmap scaleImage(Bitmap aBitmap)
    {
      int a4Height = aBitmap.Height;
      int a4Width = aBitmap.Width;

      const float planHeight = 555f;
      const float planWidth = 843.6f; 
      float factorWidth = a4Width / planHeight;
      float factorHeight = a4Height / planWidth;
      var bestFactor = System.Math.Max(factorWidth, factorHeight);

      // Floor keeps both sides at or below the target, so rounding never pushes an edge past the
      // plan area.
      return new Bitmap(aBitmap, System.Math.Floor(a4Width / bestFactor).ToInt(), System.Math.Floor(a4Height / bestFactor).ToInt());
    }

    /// <summary>
    /// Maps a module field id, used as a key in the photo and roof plan dictionaries, to the area
    /// name shown in the plan caption.
    /// </summary>
    private string getAreaName(Guid aModulfeldId)
    {
      return ModelClass.Instance.PVModule.GetModulfeld(aModulfeldId).ModulflaechenName;
    }

    /// <summary>
    /// Writes the energy balance table from Data.EnergieBilanz between a consumption header row and
    /// a yield header row.
    /// </summary>
    private void createOverview()
    {
      if (!ShowInReport(ReportConfig.Energiebilanz)) return;

      Table.Umbruch();
      Table.Zwischentitel(Properties.Resources.RS_EnergieBilanz);
      Table.ZweiSpalten(Properties.Resources.RS_Verbrauch, Properties.Resources.RS_Menge);
      for (int i = 0; i < Data.EnergieBilanz.Rows.Count; i++)
      {
        DataRow dr = Data.EnergieBilanz.Rows[i];
        // A row with text in column 0 and an empty column 3 is treated as a group heading and
        // printed bold in three columns; every other row, including one with an empty column 0, is
        // printed in four plain columns.
        if (!dr.ItemArray[0].ToString().IsEmpty() && dr.ItemArray[3].ToString().IsEmpty())
        {
          Table.DreiSpaltenFett(dr.ItemArray[0].ToString(), dr.ItemArray[1].ToString(), dr.ItemArray[2].ToString());
        }
        else
        {
          Table.VierSpalten(dr.ItemArray[0].ToString(), dr.ItemArray[1].ToString(), dr.ItemArray[2].ToString(),
                            dr.ItemArray[3].ToString());
        }
      }
      Table.ZweiSpalten(Properties.Resources.RS_Ertrag, Properties.Resources.RS_Menge);
      Table.Linie();
    }

    /// <summary>
    /// Writes one block per module area, in list order, with module type, tilt, orientation,
    /// mounting, area, optional 3D and roof images, losses and degradation. The areaIndex is used
    /// both for numbering and for looking up the 3D screenshot, so both lists are expected in the
    /// same order.
    /// </summary>
    private void addModuleConfigurationTable()
    {
      Table.FettText(Properties.Resources.RS_Solargenerator);

      for (int areaIndex = 0; areaIndex < ModelClass.Instance.PVModule.Modulfelder.Count; areaIndex++)
      {
        ModuleArea modFd = ModelClass.Instance.PVModule.Modulfelder[areaIndex];
        // Two blank rows separate each area from the previous one; the first area starts directly
        // under the heading.
        if (areaIndex != 0)
        {
          Table.ZweiSpalten("", "");
          Table.ZweiSpalten("", "");
        }

        // Areas are numbered only when there is more than one; for example the second of three
        // reads "2. " followed by the area label.
        Table.ZweiSpalten(ModelClass.Instance.PVModule.Modulfelder.Count == 1 ? Properties.Resources.RS_Modulflaeche: String.Format("{0}. {1}", areaIndex + 1, Properties.Resources.RS_Modulflaeche),  modFd.ModulflaechenName);
        Table.ZweiSpalten(String.Format("1 {0}:", Properties.Resources.RS_Solarmodule), String.Format("{0} x {1}", modFd.UsedModulAnzahl, modFd.Modul.Name));
        Table.ZweiSpalten(Properties.Resources.RS_Hersteller, modFd.Modul.Company.Name);
        Table.ZweiSpalten(modFd.ModulneigungDirekteEingabe.ShortCaption, modFd.UsedModulneigungAndUnit);
        Table.ZweiSpalten(modFd.ModulausrichtungDirekteEingabe.ShortCaption, string.Format("{0} ({1})", modFd.GetTextAusrichtung(), modFd.UsedModulausrichtungAndUnit));
        Table.ZweiSpalten(modFd.EinbausituationDirekteEingabe.Caption, modFd.GetEinbausituation());
        Table.ZweiSpalten(Properties.Resources.RS_Generatorflaeche, modFd.GeneratorflaecheText());

        if (ShowInReport(ReportConfig.ModulflaechenBild3D))
        {
          // Screenshots per module area are looked up by position, and the image is added only if
          // the file exists, so a missing screenshot silently drops the image and its caption.
          string bild = ModelClass.Instance.Visual3DModel.ScrShotsProModulFL[areaIndex];
          if (File.Exists(bild))
          {
            var image = new Bitmap(bild);
            Table.Bild(image);
            Table.Abbildungstext(string.Format(Properties.Resources.RS_Abbildungstext3D, modFd.ModulflaechenName));
          }
        }

        // Roof details require both the roof plan switch and a roof area; the mounting-frame
        // orientation and angle rows appear only for elevated modules.
        if (wantsRoofplan(areaIndex))
        {
          if (modFd.IsAufgestaendert)
          {
            Table.ZweiSpalten(modFd.OrientierungZumDach.Caption, modFd.OrientierungZumDach.ValueAndUnit);
            Table.ZweiSpalten(modFd.Aufstaenderungswinkel.Caption, modFd.Aufstaenderungswinkel.ValueAndUnit);
          }

          if (ShowInReport(ReportConfig.Dachplan))
          {
            // The roof plan image is indexed by module field id, so Data.DachplanBilder must hold
            // an entry for every roof area or the lookup throws.
            Table.Bild(Data.DachplanBilder[modFd.ModulfeldId]);
            Table.Abbildungstext(string.Format(Properties.Resources.RS_Abbildungstext, modFd.ModulflaechenName));
          }
        }

        //Verluste
        Table.FettText(Properties.Resources.RS_Verluste);
        // Without a 3D model the shading is reported here: a percentage row for plain shading, or
        // the horizon image when horizon shading is used and enabled. With 3D only the losses
        // heading is written.
        if (!Has3D)
        {
          if (!modFd.Verschattung.IsHorizontVerschattung)
          {
            Table.ZweiSpalten(modFd.Verschattung.ProzentualeVerschattung.Caption, modFd.Verschattung.ProzentualeVerschattung.ValueAndUnit);
          }
          else
          {
            if (ShowInReport(ReportConfig.Horizont))
            {
              Table.Bild(Data.Horizontbild[modFd.ModulfeldId]);
              Table.Abbildungstext(string.Format(Properties.Resources.RS_Abbildung,string.Format("{0} {1} {2}", Properties.Resources.RS_Horizont, Properties.Resources.RS_Von, modFd.ModulflaechenName)));
            }
          }
        }

        if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
        {
          if (ShowInReport(ReportConfig.Moduldegradation))
          {
            // The plural label is used when the year value is above 1, so a value of exactly 1
            // reads as singular.
            string unit = modFd.Jahr1.Value>1 ? Properties.Resources.RS_Jahren : Properties.Resources.RS_Jahr;
            Table.ZweiSpalten(Properties.Resources.RS_VerbleibendeLeistungNach + " " + modFd.Jahr1.Value + " " + unit, modFd.Verlust1.ValueAndUnit);
            Table.Bild(Data.ModuldegradationBilder[modFd.ModulfeldId]);
            Table.Abbildungstext(string.Format(Properties.Resources.RS_Abbildung, string.Format("{0} {1} {2}", Properties.Resources.rs_Moduldegradation, Properties.Resources.RS_Von, modFd.ModulflaechenName)));
          }
        }
      }
    }

    /// <summary>
    /// Writes one block per inverter connection with its connected areas, then each inverter in it
    /// with count, name, maker, optional power optimizer and connection text.
    /// </summary>
    private void addInverterTable()
    {
      Table.FettText(Properties.Resources.RS_Wechselrichter);

      InverterModel invModel = ModelClass.Instance.InverterData;

      for (int areaIndex = 0; areaIndex < invModel.Verschaltungen.Count; areaIndex++)
      {
        var activeAreas = new ModuleAreaList(invModel.Verschaltungen[areaIndex].ConnectedModulAreaIDs);

        if (areaIndex != 0)
        {
          Table.ZweiSpalten("", "");
        }
        // The numbering decision checks the number of module areas, not the number of connections,
        // so with one module area no connection gets a number.
        Table.ZweiSpalten(ModelClass.Instance.PVModule.Modulfelder.Count == 1 ? Properties.Resources.RS_Modulflaeche : String.Format("{0}. {1}", areaIndex + 1, Properties.Resources.RS_Modulflaeche), activeAreas.Bezeichnung);
        for (int invIndex = 0; invIndex < invModel.Verschaltungen[areaIndex].Count; invIndex++)
        {
          var wr = invModel.Verschaltungen[areaIndex][invIndex];
          Table.ZweiSpalten(String.Format("{0} ({1})", Properties.Resources.RS_Wechselrichter, invIndex + 1), String.Format("{0} x {1}", wr.Haeufigkeit, wr.Inverter.Name));
          Table.ZweiSpalten(Properties.Resources.RS_Hersteller, wr.Inverter.Company);

          if (wr.HasLeistungsoptimierer)
          {
            Table.ZweiSpalten(Properties.Resources.RS_Leistungsoptimierer, Properties.Resources.RS_vorhanden);
          }

          Table.ZweiSpalten(Properties.Resources.RS_Verschaltung, wr.MppText);
        }
      }
    }

    /// <summary>
    /// Appends the data sheets in the order modules, inverters, backup generator, battery inverters
    /// and batteries; each helper checks its own switch.
    /// </summary>
    private void createExecution()
    {
      addModuleTable();
      addInverterInfos();
      addGeneratorInfosTable();
      addBatteryInverterInfosTable();
      addBatteryInfosTable();
    }

    /// <summary>
    /// Writes location, weather data and system type, then a consumption block only when the system
    /// has consumption.
    /// </summary>
    private void addLocationAndConsumptionTable()
    {
      var systemType = new Authorization.SystemAndEconomySelect();
      ProjectdataModel projData = ModelClass.Instance.ProjectData;
      MeteoModel meteo = ModelClass.Instance.Meteo;
      Table.ZweiSpalten(projData.AnlagenStandort.City.ShortCaption, projData.AnlagenStandort.City.Value);
      Table.ZweiSpalten(ModelClass.Instance.Meteo.GetMeteoValueForGui.Caption, meteo.MeteoName);
      Table.ZweiSpalten(Properties.Resources.RS_Anlagenart, systemType.SelectedProjectType.DisplayName);

      if (!ModelClass.Instance.SystemData.HasConsumption) return;

      Table.FettText(Properties.Resources.RS_Verbrauch);
      VerbrauchModel verbrauch = ModelClass.Instance.VerbrauchData;
      double peakLoad = verbrauch.VerbrauchsleistungMaxkW;
      double peakTime = verbrauch.VerbrauchsleistungMaxZeit;
      Table.ZweiSpalten(Properties.Resources.RS_Gesamtverbrauch, verbrauch.Verbrauch.JahreswertGui);
      // For off-grid systems peak load and time are printed as the two raw numbers joined by a
      // space; otherwise the prepared peak load text is used.
      Table.ZweiSpalten(Properties.Resources.RS_Spitzenlast, ModelClass.Instance.SystemData.OffGrid
        ? string.Format("{0} {1}", peakLoad, peakTime)
        : verbrauch.VerbrauchsleistungMaxText);
    }

    /// <summary>
    /// Only for off-grid systems: writes the backup generator power, cluster totals and autonomy
    /// time, then one block per cluster with inverter and battery details.
    /// </summary>
    private void addClusterTable()
    {
      if (!ModelClass.Instance.SystemData.OffGrid) return;
      Cluster.ClusterkonfigurationModel cluster = ModelClass.Instance.Clusterkonfiguration;

      Table.FettText(Properties.Resources.RS_Zusatzgenerator);
      Table.ZweiSpalten(Properties.Resources.RS_Dauerleistung, string.Format("{0} kW", ModelClass.Instance.ZusatzgeneratorData.Dauerleistung_GesamtPhasen));

      Table.FettText(string.Format("{0} {1} {2}", Properties.Resources.RS_Batteriewechselrichter, Properties.Resources.RS_und, Properties.Resources.RS_Batterie));
      Table.ZweiSpalten(Properties.Resources.RS_Gesamtleistung, string.Format("{0} kW", cluster.GesamtLeistungEineNachkommastelle));
      Table.ZweiSpalten(Properties.Resources.RS_Gesamtbatterieenergie, string.Format("{0} kWh",cluster.GesamtBatterieenergieKwh.Round(1)));
      // Autonomy time is computed from the unrounded total battery energy, while the energy row
      // above is rounded to one decimal.
      Table.ZweiSpalten(Properties.Resources.RS_Autonomiezeit, string.Format("{0} {1}",ModelClass.Instance.VerbrauchData.IstAutonomiezeit(cluster.GesamtBatterieenergieKwh), Properties.Resources.RS_Tage));


      foreach (ClusterModel clusterModel in cluster.Clusters)
      {
        // Battery count, series count and string count are joined with commas and a trailing
        // space, then prefixed to the battery name in the row below.
        string anzUndReihe = string.Format("{0}, {1}, {2} ", clusterModel.AnzahlBatt.Value, clusterModel.AnzahlBattReihe, clusterModel.AnzahlBattStraenge);

        Table.ZweiSpalten(clusterModel.ClusterName, "");
        Table.ZweiSpalten(string.Format("{0} {1}", Properties.Resources.RS_Batteriewechselrichter, Properties.Resources.RS_Hersteller), clusterModel.BattWechselrichter.Parameter.CompanyName);
        Table.ZweiSpalten(Properties.Resources.RS_Batteriewechselrichter, string.Format("{0} x {1}", clusterModel.AnzahlWR.Value, clusterModel.BattWechselrichter.Parameter.Name));
        Table.ZweiSpalten(string.Format("{0} {1}", Properties.Resources.RS_Batterie, Properties.Resources.RS_Hersteller), clusterModel.Batterie.BatterieDBParameter.CompanyName);
        Table.ZweiSpalten(Properties.Resources.RS_Batterie, anzUndReihe + clusterModel.Batterie.BatterieDBParameter.Name);
        Table.ZweiSpalten(Properties.Resources.RS_Leistung, string.Format("{0} kW", clusterModel.GetClusterleistung));
      } 
    }

    /// <summary>
    /// The system setup page is written only when its switch is on; the sub-tables inside decide
    /// for themselves whether they apply, then a warranty footnote and a closing line follow.
    /// </summary>
    private void createSystemSetup()
    {
      if (!ShowInReport(ReportConfig.AufbauAnlage)) return;

      Table.Umbruch();
      Table.Zwischentitel(Properties.Resources.RS_AufbauDerAnlage);
      addLocationAndConsumptionTable();
      addModuleConfigurationTable();
      addInverterTable();
      addGridInfosTable();
      addCableInfosTable();
      addBatterySystemTable();
      addClusterTable();
      Table.Fusszeile(Properties.Resources.RS_EsGeltenDieGarantiebestimmungenDerJeweiligenHersteller);
      Table.Linie();
    }

    private void addBatterySystemTable()
    {
      // The battery system is read before the flag check, but nothing from it is used unless the
      // system has a battery system.
      BatterySystemModel batterySystem = ModelClass.Instance.BatterySystem;
      if (!ModelClass.Instance.SystemData.HasBatterySytem) return;

      Table.FettText(Properties.Resources.RS_Batteriesystem);
      Table.ZweiSpalten(batterySystem.CompanyName.Caption, batterySystem.CompanyName.Value);
      Table.ZweiSpalten(batterySystem.SystemName.Caption, batterySystem.SystemName.Value);
      Table.ZweiSpalten(batterySystem.NominalPower.Caption, batterySystem.NominalPower.ValueAndUnit);
      Table.ZweiSpalten(batterySystem.MaxCharge.Caption, batterySystem.MaxCharge.ValueAndUnit);
      Table.ZweiSpalten(batterySystem.MaxDischarge.Caption, batterySystem.MaxDischarge.ValueAndUnit);
      Table.ZweiSpalten(string.Format("{0}", Properties.Resources.RS_Batterien), string.Format("{0} x {1}", batterySystem.NumberOfBatteries, batterySystem.BatteryType.Name));
      Table.ZweiSpalten(Properties.Resources.RS_Hersteller, batterySystem.BatteryType.CompanyName);
      // Capacity is passed as the model's C10 value without a unit appended here.
      Table.ZweiSpalten(Properties.Resources.RS_Kapazitaet, batterySystem.C10);
      Table.ZweiSpalten(batterySystem.BatteryVoltage.Caption, batterySystem.BatteryVoltage.ValueAndUnit);
    }

    private void addGridInfosTable()
    {
      ACNetzModel netzModel = ModelClass.Instance.ACNetz;
      Table.FettText(Properties.Resources.RS_AC_Netz);
      Table.ZweiSpalten(netzModel.AnzahlPhasen.Caption, netzModel.AnzahlPhasen.ValueAndUnit);
      Table.ZweiSpalten(netzModel.NetzSpannung.Caption, netzModel.NetzSpannung.ValueAndUnit);
      // The displacement factor is printed with a fixed "1:" prefix in front of its value and
      // unit.
      Table.ZweiSpalten(netzModel.Verschiebefaktor.Caption, "1:" + netzModel.Verschiebefaktor.ValueAndUnit);

      // The curtailment row appears only when percentage curtailment is selected.
      if (netzModel.IstProzentualeAbregelung)
      {
        Table.ZweiSpalten(netzModel.ProzentualeAbregelung.Caption, netzModel.ProzentualeAbregelung.ValueAndUnit);
      }
    }

    private void addCableInfosTable()
    {
      if (!ModelClass.Instance.SystemData.HasCable) return;

      Table.FettText(Properties.Resources.RS_Kabel);
      // The total loss is stored as a fraction and shown as a percentage with two decimals, e.g.
      // 0.01234 becomes 1.23 %.
      Table.ZweiSpalten(ModelClass.Instance.ACNetz.Gesamtverlust.ShortCaption, 
        string.Format("{0} %", (ModelClass.Instance.ACNetz.Gesamtverlust.Value * 100d).Round(2)));
    }

    /// <summary>
    /// Finds the font size for the trial watermark text: starting at 80 and stepping by 10, it
    /// measures until the text is at least 1000 wide, then steps back one size. If 130 is the first
    /// size reaching 1000, the font returned is 120.
    /// </summary>
    private Font getMaxFont(Graphics aGraphics)
    {
      int maxFontWidth = 70;
      SizeF stringSize;
      do
      {
        maxFontWidth = maxFontWidth + 10;
        var testFont = new Font("Arial", maxFontWidth, FontStyle.Bold);
        stringSize = aGraphics.MeasureString(Properties.Resources.RS_Trialversion, testFont);
        testFont.Dispose();
      } while (stringSize.Width < 1000);

      // Steps back because the loop always exits one step past the last size that was still
      // narrower than 1000.
      maxFontWidth = maxFontWidth - 10;     // eins zu weit drauf

      return new Font("Arial", maxFontWidth, FontStyle.Bold);
    }

    /// <summary>
    /// Produces the watermark image used as a report variable: a 2x2 blank bitmap unless the
    /// program is licensed and in trial mode, otherwise a transparent canvas with the trial text
    /// drawn at y 650 and rotated by -25 degrees.
    /// </summary>
    private Bitmap writerCanvas()
    {
      if (!ProgramInfo.HasLicenseAndIsTrial)
        return new Bitmap(2, 2);

      var image = new Bitmap(1000,1414);

      using (var graphics = Graphics.FromImage(image))
      {
        graphics.Clear(Color.Transparent);
        graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
        graphics.TextContrast = 0;
        graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;

        // An alpha of 180 makes the silver text partly transparent, so the report content stays
        // readable beneath it.
        Color silverTransparent = Color.FromArgb(180, Color.Silver);
        var transparentSilverBrush = new SolidBrush(silverTransparent);
        Font maxFont = getMaxFont(graphics);
     
        graphics.DrawString(Properties.Resources.RS_Trialversion, maxFont, transparentSilverBrush, 0, 650);
      }

      return DrawText(image, -25);
    }

    /// <summary>
    /// Draws the image onto a new bitmap of the same size, rotated by the given angle around its
    /// center; corners that rotate outside the canvas are cut off.
    /// </summary>
    private Bitmap DrawText(Image img, Single angle)
    {
      var returnBitmap = new Bitmap(img.Width, img.Height);
      using (Graphics graphics = Graphics.FromImage(returnBitmap))
      {
        graphics.TranslateTransform(img.Width / 2f, img.Height / 2f);//set the rotation point as the center into the matrix

        graphics.RotateTransform(angle);//rotate

        graphics.TranslateTransform(-(float)img.Width / 2f, -(float)img.Height / 2f);//restore rotation point into the matrix

        graphics.DrawImage(img, new Point(0, 0));//draw the image on the new bitmap
      }

      return returnBitmap;
    }

    /// <summary>
    /// Returns one to three lines for the small header fields: always the offer date, then project
    /// number and customer number only when each is not empty.
    /// </summary>
    private List<string> getProjectDetails()
    {
      var projDetails = new List<string> { string.Format("{0} : {1}", Properties.Resources.RS_Angebotsdatum, DateTime.Today.ToShortDateString()) };

      if (!ModelClass.Instance.ProjectData.Projektnummer.Value.IsEmpty())
        projDetails.Add(ModelClass.Instance.ProjectData.Projektnummer.GetCaptionAndValue());

      if (!ModelClass.Instance.ProjectData.CustomerDetails.Kundennummer.Value.IsEmpty())
        projDetails.Add(ModelClass.Instance.ProjectData.CustomerDetails.Kundennummer.GetCaptionAndValue());

      return projDetails;
    }

    /// <summary>
    /// Sets the template variables for the page header and footer, the watermark and the trial
    /// flag, then writes the overview page when it is enabled.
    /// </summary>
    private void createVariables()
    {
      ProjectdataModel projData = ModelClass.Instance.ProjectData;

      Table.Variable("Bearbeiter", projData.Bearbeiterin.GetCaptionAndValue());
      string unternehmen = string.Format("{0}:\n{1}", Properties.Resources.RS_Unternehmen, IniObj.Instance.UserData.UnternehmenOderLeertext);
      Table.Variable("Firma", unternehmen);
      List<string> lstProjDetails = getProjectDetails();
      // Always fills exactly three header slots; missing entries get a single space. Example: with
      // only a project number, slot 0 is the date, slot 1 the number and slot 2 is " ".
      for (int i = 0; i < 3; i++)
      {
        string myString = lstProjDetails.Count >= (i + 1) ? lstProjDetails[i] : " ";
        Table.Variable("FirmaKlein" + i, myString);
      }

      Table.Variable("JalvivioProgrammName", ProgramInfo.ProgrammNameVersionRelease);
      Table.Variable("JalvivioFirma", ProgramInfo.CompanyInfo.Company);
      Table.Variable("Seite", Properties.Resources.RS_Seite);
      Table.Variable("Von", Properties.Resources.RS_Von);
      Table.Variable("Wzsc", writerCanvas());
      Table.Variable("Trial", ProgramInfo.HasLicenseAndIsTrial);
      // The variables above are set even when the overview is off, so the header and footer still
      // have their values.
      if (!ShowInReport(ReportConfig.Uebersicht)) return;

      addOverviewDat();
      addOverviewEnergyAndConsumption();
      addOverviewEconomy();

      Table.Fusszeile(Properties.Resources.RS_DieErgebnisseSindDurchEineMathematischeModellrechnungDerFirma);
    }

    /// <summary>
    /// Writes battery data sheets: the battery system type if present, and for off-grid systems
    /// every battery in the cluster configuration, so both can appear in one report.
    /// </summary>
    private void addBatteryInfosTable()
    {
      if (!ShowInReport(ReportConfig.DatenblattBatterie)) return;

      if (ModelClass.Instance.SystemData.HasBatterySytem)
      {
        batteryInfoTable(ModelClass.Instance.BatterySystem.BatteryType);
      }

      if (ModelClass.Instance.SystemData.OffGrid)
      {
        foreach (BatterieDb2Calc batterie in ModelClass.Instance.Clusterkonfiguration.AllBatteries)
        {
          batteryInfoTable(batterie);
        }
      }
    }

    /// <summary>
    /// Writes one battery data sheet on a new page; availability is the inverse of the discontinued
    /// flag.
    /// </summary>
    private void batteryInfoTable(BatterieDb2Calc batterie)
    {
      Table.Umbruch();
      Table.Zwischentitel(string.Format("{0} {1}", Properties.Resources.RS_Batterie, batterie.Name));
      Table.ZweiSpalten(Properties.Resources.RS_Hersteller, batterie.CompanyName);
      Table.ZweiSpalten(Properties.Resources.RS_Lieferbar, (!batterie.Discontinued).ToYesNoString());

      Table.FettText(Properties.Resources.RS_MechanischeDaten);
      Table.ZweiSpalten(Properties.Resources.RS_AnzahlDerZellenInReihe, batterie.NumberOfCellsSerie.ToString());
      // Dimensions are multiplied by 1000 and efficiencies and self-discharge by 100 before
      // printing, while the unit text comes from the battery's own unit list. A length of 0.3, for
      // example, prints as 300 with the unit stored for the Length field.
      Table.ZweiSpalten(Properties.Resources.RS_Laenge, String.Format("{0} {1}", batterie.Length*1000, getTupelWert(batterie.Units, batterie.FieldName(b => b.Length))));
      Table.ZweiSpalten(Properties.Resources.RS_Breite, String.Format("{0} {1}", batterie.Width*1000, getTupelWert(batterie.Units, batterie.FieldName(b => b.Width))));
      Table.ZweiSpalten(Properties.Resources.RS_Hoehe, String.Format("{0} {1}", batterie.Height * 1000, getTupelWert(batterie.Units, batterie.FieldName(b => b.Height))));
      Table.ZweiSpalten(Properties.Resources.RS_Gewicht, String.Format("{0} {1}", batterie.Weight, getTupelWert(batterie.Units, batterie.FieldName(b => b.Weight))));

      Table.FettText(Properties.Resources.RS_ElektrischeDaten);
      Table.ZweiSpalten(Properties.Resources.RS_Ladewirkungsgrad, String.Format("{0} {1}", batterie.ChargeEfficiency * 100, getTupelWert(batterie.Units, batterie.FieldName(b => b.ChargeEfficiency))));
      Table.ZweiSpalten(Properties.Resources.RS_Entladewirkungsgrad, String.Format("{0} {1}", batterie.DischargeEfficiency * 100, getTupelWert(batterie.Units, batterie.FieldName(b => b.DischargeEfficiency))));
      Table.ZweiSpalten(Properties.Resources.RS_Selbstentladung, String.Format("{0} {1}", batterie.Selfdischarge * 100, getTupelWert(batterie.Units, batterie.FieldName(b => b.Selfdischarge))));
      Table.ZweiSpalten(Properties.Resources.RS_Nennspannung, String.Format("{0} {1}", batterie.RatedVoltageCalculated, getTupelWert(batterie.Units, batterie.FieldName(b => b.RatedVoltage))));
      // The internal resistance is also scaled by 1000; the rated voltage uses the calculated
      // value but the unit stored for the RatedVoltage field.
      Table.ZweiSpalten(Properties.Resources.RS_Innenwiderstand, String.Format("{0} {1}", batterie.InternalResistance * 1000, getTupelWert(batterie.Units, batterie.FieldName(b => b.InternalResistance))));

      Table.ZweiSpalten(Properties.Resources.RS_HaltbarkeitLadeEntladeZyklen, batterie.LifeCycles.ToString());

      Table.Linie();
    }

    /// <summary>
    /// Writes one data sheet per battery inverter from the cluster configuration; blank two-column
    /// rows separate the AC values, battery voltage limits and self-consumption values.
    /// </summary>
    private void addBatteryInverterInfosTable()
    {
      if (!ShowInReport(ReportConfig.DatenblattBatterieWr)) return;

      foreach (BatterieInvDb2Calc inverter in ModelClass.Instance.Clusterkonfiguration.AllBatterieInverters)
      {
        Table.Umbruch();
        Table.Zwischentitel(string.Format("{0} {1}", Properties.Resources.RS_Batteriewechselrichter, inverter.Name));
        Table.ZweiSpalten(Properties.Resources.RS_Hersteller, inverter.CompanyName);
        Table.ZweiSpalten(Properties.Resources.RS_Lieferbar, inverter.Available.ToYesNoString());

        Table.FettText(Properties.Resources.RS_ElektrischeDaten);
        Table.ZweiSpalten(Properties.Resources.RS_Nennspannung, String.Format("{0} {1}", inverter.AC_RatedVoltage, getTupelWert(inverter.Units, inverter.FieldName(b => b.AC_RatedVoltage))));
        Table.ZweiSpalten(Properties.Resources.RS_Dauerleistung, String.Format("{0} {1}", inverter.AC_RatedPower_25C, getTupelWert(inverter.Units, inverter.FieldName(b => b.AC_RatedPower_25C))));
        Table.ZweiSpalten(Properties.Resources.RS_Leistung30Min, String.Format("{0} {1}", inverter.AC_30MinPower, getTupelWert(inverter.Units, inverter.FieldName(b => b.AC_30MinPower))));
        Table.ZweiSpalten(Properties.Resources.RS_MaxEingangsstrom, String.Format("{0} {1}", inverter.AC_MaxGenCurrent, getTupelWert(inverter.Units, inverter.FieldName(b => b.AC_MaxGenCurrent))));
        Table.ZweiSpalten("", "");
        Table.ZweiSpalten(string.Format("{0} {1}", Properties.Resources.RS_Batteriespannung, Properties.Resources.RS_ObereGrenze),
          String.Format("{0} {1}", inverter.Batt_MaxInputVoltage, getTupelWert(inverter.Units, inverter.FieldName(b => b.Batt_MaxInputVoltage))));
        Table.ZweiSpalten(string.Format("{0} {1}", Properties.Resources.RS_Batteriespannung, Properties.Resources.RS_UntereGrenze),
          String.Format("{0} {1}", inverter.Batt_MinInputVoltage, getTupelWert(inverter.Units, inverter.FieldName(b => b.Batt_MinInputVoltage))));
        Table.ZweiSpalten(string.Format("{0} {1}", Properties.Resources.RS_Batterie, Properties.Resources.RS_Nennspannung),
          String.Format("{0} {1}", inverter.Batt_RatedInputVoltage, getTupelWert(inverter.Units, inverter.FieldName(b => b.Batt_RatedInputVoltage))));
        Table.ZweiSpalten(Properties.Resources.RS_MaxBatterieladestrom, String.Format("{0} {1}", inverter.Batt_MaxCurrent, getTupelWert(inverter.Units, inverter.FieldName(b => b.Batt_MaxCurrent))));
        Table.ZweiSpalten("", "");
        Table.ZweiSpalten(Properties.Resources.RS_EigenverbrauchOhneLast, String.Format("{0} {1}", inverter.Consumption_WithoutLast, getTupelWert(inverter.Units, inverter.FieldName(b => b.Consumption_WithoutLast))));
        Table.ZweiSpalten(Properties.Resources.RS_EigenverbrauchStandby, String.Format("{0} {1}", inverter.Consumption_Standby, getTupelWert(inverter.Units, inverter.FieldName(b => b.Consumption_Standby))));

        Table.Linie();
      }
    }

    /// <summary>
    /// Needs both the switch for this data sheet and a backup generator in the system.
    /// </summary>
    private void addGeneratorInfosTable()
    {
      if (!ShowInReport(ReportConfig.DatenblattZusatz) || !ModelClass.Instance.SystemData.HasBackUpGenerator) return;

      Table.Umbruch();
      GeneratorDb2Calc generator = ModelClass.Instance.ZusatzgeneratorData.Parameter;
      Table.Zwischentitel(string.Format("{0} {1}", Properties.Resources.RS_Zusatzgenerator, generator.Name));
      Table.ZweiSpalten(Properties.Resources.RS_Hersteller, generator.Company);
      Table.ZweiSpalten(Properties.Resources.RS_Lieferbar, (!generator.Discontinued).ToYesNoString());

      Table.FettText(Properties.Resources.RS_ElektrischeDaten);
      Table.ZweiSpalten(Properties.Resources.RS_AnzahlPhasen, generator.NumberOfPhases.ToString());
      Table.ZweiSpalten(Properties.Resources.RS_Nennspannung, String.Format("{0} {1}", generator.AC_RatedVoltage, getTupelWert(generator.Units, generator.FieldName(b => b.AC_RatedVoltage))));
      Table.ZweiSpalten(Properties.Resources.RS_Dauerleistung, String.Format("{0} {1}", generator.AC_RatedPower, getTupelWert(generator.Units, generator.FieldName(b => b.AC_RatedPower))));
      Table.ZweiSpalten(Properties.Resources.RS_Brennstoff, generator.FuelName);
      Table.ZweiSpalten("", "");
      Table.ZweiSpalten(string.Format("{0}:", Properties.Resources.RS_VerbrauchBei), string.Empty);
      // Each consumption pair is printed as load value with its label and fuel amount with the
      // litre label.
      foreach (TupelViewModel<double, double> consumption in generator.Consumption)
      {
        Table.ZweiSpalten(string.Format("{0} {1}", consumption.Value1, Properties.Resources.RS_Auslastung),
                          string.Format("{0} {1}", consumption.Value2, Properties.Resources.RS_Liter));
      }

      Table.Linie();
    }

    /// <summary>
    /// Writes one data sheet per group of identical inverters; the first element of each group
    /// stands for the group and is stored in itt for the helpers.
    /// </summary>
    private void addInverterInfos()
    {
      if (!ShowInReport(ReportConfig.DatenblattInv)) return;
      foreach (IGrouping<Guid, WrObj> sameInverter in ModelClass.Instance.InverterData.SameInverters)
      {
        Table.Umbruch();
        itt = sameInverter.ElementAt(0).Inverter;
        addInverterNameTable();
        addInverterElectricalTable();
        addInverterRadiationTable();
      }
    }

    private void addInverterNameTable()
    {
      Table.Zwischentitel(string.Format("{0} {1}", Properties.Resources.RS_Wechselrichter, itt.Name));
      Table.ZweiSpalten(Properties.Resources.RS_Hersteller, itt.Company);
      // Availability is read from the field list with the battery field name for availability, and
      // IsAvailable is cast to bool before conversion.
      Table.ZweiSpalten(getInvProperty(BatteryFieldNames.AvailableField), ((bool) itt.IsAvailable).ToYesNoString());
    }

    private void addInverterElectricalTable()
    {
      Table.FettText(Properties.Resources.RS_ElektrischeDaten);
      // Each row takes its label and unit from the inverter's product field list by field name;
      // consumption values are multiplied by 1000 and the eta change by 100 before rounding.
      addInvMatchingRow(ProductManagerFieldNames.InvDcPowerRating, itt.DcPowerRating.Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvSeheinLeistring, itt.Scheinleistung);
      addInvMatchingRow(ProductManagerFieldNames.InvMaxDcPower, itt.MaxDcPower.Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvMaxAcPower, itt.MaxAcPower.Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvStandbyConsumption, (itt.StandbyConsumption * 1000).Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvNightConsumption, (itt.NightConsumption * 1000).Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvFeedInFrom, (itt.FeedInFrom * 1000).Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvMaxCurrentDc, itt.MaxCurrentDc.Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvMaxInputVoltageDc, itt.MaxInputVoltageDc.Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvNominalVoltageDc, itt.NominalVoltageDc.Round(2));
      addInvMatchingRow(ProductManagerFieldNames.InvNumberOfPhases, itt.NumberOfPhases);
      addInvMatchingRow(ProductManagerFieldNames.InvDcInputCount, itt.DcInputCount.Round(0));
      addInvMatchingRow(BatteryFieldNames.WithTransformerField, itt.WithTransformer.ToYesNoString());
      addInvMatchingRow(ProductManagerFieldNames.InvChangeOfEta, (itt.ChangeOfEta * 100).Round(2));
    }

    private void addInverterRadiationTable()
    {
      addInverterRadiationHeader();
      addInverterRadiationRows();
    }

    /// <summary>
    /// Writes the values per MPP tracker from the database list sorted by position; the loop
    /// counter indexes that sorted list, while its bound is the count of MPP wrappers on the
    /// inverter.
    /// </summary>
    private void addInverterRadiationRows()
    {
      InvMPP[] inMPPList = itt.DbInverter.InvMPP.OrderBy(a => a.Postion).Select(a => a).ToArray();

      for (int currentMpp = 0; currentMpp < itt.MppWrapperListe.Count; currentMpp++)
      {
        // When all trackers are equal only the first is written, without a numbered tracker
        // heading; e.g. three equal trackers give one block, three different ones give blocks 1, 2
        // and 3.
        if (currentMpp == 1 && itt.MppAreEqual) break;

        Table.ZweiSpalten("", "");
        if(!itt.MppAreEqual)
          Table.ZweiSpalten(string.Format("{0} {1}", Properties.Resources.RS_MPPTracker, currentMpp + 1) , "");

        addInvMatchingRow(ProductManagerFieldNames.InvMaxCurrentPerMpp,
                        Convert.ToDouble(inMPPList[currentMpp].MaxCurrentPerMPP_Tracker).Round(2));
        addInvMatchingRow(ProductManagerFieldNames.InvMaxPowerPerMpp, 
                        Convert.ToDouble(inMPPList[currentMpp].MaxPowerPerMPP_Tracker).Round(2));
        addInvMatchingRow(ProductManagerFieldNames.InvUMppMin, 
                        Convert.ToDouble(inMPPList[currentMpp].U_MPP_Min).Round(2));
        addInvMatchingRow(ProductManagerFieldNames.InvUMppMax, 
                        Convert.ToDouble(inMPPList[currentMpp].U_MPP_Max).Round(2));
      }

      Table.Linie();
    }

    private void addInverterRadiationHeader()
    {
      Table.FettText(Properties.Resources.RS_MPPTracker);
      // Matching efficiencies are stored as fractions and printed as percentages with two
      // decimals.
      addInvMatchingRow(InverterFieldNames.MatchingEtaMpp20, (itt.MatchingEtaMpp20 * 100).Round(2));
      addInvMatchingRow(InverterFieldNames.MatchingEtaMpp100, (itt.MatchingEtaMpp100 * 100).Round(2));
      addInvMatchingRow(InverterFieldNames.NumberOfMpPs, itt.NumberOfMpPs);
    }

    /// <summary>
    /// Writes the project part of the title page: picture, address, commissioning date and
    /// description, or a placeholder text when both address and description are empty.
    /// </summary>
    private void addTitlePageProject()
    {
      ProjectdataModel proj = ModelClass.Instance.ProjectData;
      Table.TitelblattZwischentitel(Properties.Resources.RS_Projekt);
      // A 2x2 bitmap with hasPicture false is passed when there is no project picture, so
      // Titelbild always receives a bitmap.
      Bitmap projectPicture = new Bitmap(2, 2);
      bool hasPicture = false;
      if (ModelClass.Instance.ProjectData.Projektabbildung.Value != null)
      {
        projectPicture = new Bitmap(ModelClass.Instance.ProjectData.Projektabbildung.Value);
        hasPicture = true;
      }
      Table.Titelbild(projectPicture, hasPicture);

      if (proj.AnlagenStandort.Anschrift.Value.IsEmpty() && proj.Projektbeschreibung.Value.IsEmpty())
        Table.TitelblattText(Properties.Resources.RS_DieseRubrikEnthaeltKeineDaten);
      else
      {
        // Line breaks inside the address are followed by a space so continued lines are indented
        // by one character.
        Table.TitelblattText(string.Format("{0}:",proj.AnlagenStandort.Anschrift.Caption) + 
            "\n" + proj.AnlagenStandort.Anschrift.Value.Replace("\n", "\n ") + "\n" +
            string.Format("{0}: {1}", Properties.Resources.RS_DatumInbetriebnahme, proj.InbetriebnahmeDatum.Value.ToShortDateString()) +
            "\n\n" + string.Format("{0}:", proj.Projektbeschreibung.Caption) + 
            "\n" + proj.Projektbeschreibung.Value);
        // The separator line is drawn only after real content, not after the placeholder text.
        Table.TitelblattLinie();
      }
     
    }

    private bool Has3D
    {
      get { return ModelClass.Instance.SystemData.Has3D; }
    }

    /// <summary>
    /// Writes the overview page's system data: optional 3D picture, system type, location, weather
    /// data, generator power and area, module and inverter counts and, with a battery system, the
    /// battery count, then the circuit scheme image.
    /// </summary>
    private void addOverviewDat()
    {
      Table.Umbruch();
      Table.ZweiSpalten(Properties.Resources.RS_Anlagendaten, "");

      if (ShowInReport(ReportConfig.UebersichtsBild3D))
        Table.Bild(new Bitmap(ModelClass.Instance.Visual3DModel.ProjScreenShot));

      Table.ZweiSpalten(Properties.Resources.RS_Leer, "");
      Table.FettText(new Authorization.SystemAndEconomySelect().SelectedProjectType.DisplayName);

      ProjectdataModel projData = ModelClass.Instance.ProjectData;
      Table.ZweiSpalten(projData.AnlagenStandort.City.ShortCaption, projData.AnlagenStandort.City.Value);

      MeteoModel meteo = ModelClass.Instance.Meteo;
      Table.ZweiSpalten(meteo.GetMeteoValueForGui.Caption, meteo.MeteoName);

      Table.ZweiSpalten(Properties.Resources.RS_PVGeneratorleistung, ModelClass.Instance.PVModule.GeneratorleistungText);
      Table.ZweiSpalten(Properties.Resources.RS_Generatorflaeche, ModelClass.Instance.PVModule.GeneratorflaecheText);
      Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + Properties.Resources.RS_PVModule, ModelClass.Instance.PVModule.AnzahlModuleGesamt.ToString());
      // Singular or plural labels are chosen by the count, so exactly one inverter or battery uses
      // the singular form.
      string invText = ModelClass.Instance.InverterData.AnzahlWR == 1 ? Properties.Resources.RS_Wechselrichter : Properties.Resources.RS_WechselrichterPlural;
      Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + invText, ModelClass.Instance.InverterData.AnzahlWR.ToString());
      if (ModelClass.Instance.SystemData.HasBatterySytem)
      {
        string batteryText = ModelClass.Instance.BatterySystem.NumberOfBatteries == 1 ? Properties.Resources.RS_Batterie : Properties.Resources.RS_Batterien;
        Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + batteryText, ModelClass.Instance.BatterySystem.NumberOfBatteries.ToString());
      }
      Table.Linie();

      Table.ZweiSpalten(Properties.Resources.RS_Schaltschema, "");
      Table.Bild(Data.Schaltschema);
    }

    /// <summary>
    /// Writes the overview results: PV energy, consumption figures when there is consumption,
    /// specific yield, performance ratio, autarky with a battery, shading loss and avoided
    /// emissions.
    /// </summary>
    private void addOverviewEnergyAndConsumption()
    {
      var ergebnisse = ModelClass.Instance.Result.SimulationResults;

      Table.ZweiSpalten(Properties.Resources.RS_Ergebnisse, ""); 
      Table.ZweiSpalten(Properties.Resources.RS_Leer, "");
      Table.FettText(Properties.Resources.RS_DerErtrag);

      Table.ZweiSpalten(Properties.Resources.RS_PVGeneratorEnergie, ergebnisse.PVGeneratorenergieAC.ValueAndUnitInCurrentUnitSystem(0));
      if (ModelClass.Instance.SystemData.HasConsumption)
      {
        // With a battery system the direct self-consumption is shown; without one, the total
        // self-consumption.
        var eik = ModelClass.Instance.SystemData.HasBatterySytem 
          ? ergebnisse.ResultsVerbrauch.DirekterEigenverbrauch 
          : ergebnisse.ResultsVerbrauch.Eigenverbrauch;
        Table.ZweiSpalten(Properties.Resources.RS_Eigenverbrauch, eik.ValueAndUnitInCurrentUnitSystem(0));
        Table.ZweiSpalten(Properties.Resources.RS_Netzeinspeisung, ergebnisse.ResultsVerbrauch.Netzeinspeisung.ValueAndUnitInCurrentUnitSystem(0));
        Table.ZweiSpalten(Properties.Resources.RS_DegradierteNetzeinspeisungImErstenJahr, ergebnisse.ResultsVerbrauch.NetzeinspeisungDegradiert.ValueAndUnitInCurrentUnitSystem(0));
      }
      Table.ZweiSpalten(Properties.Resources.RS_SpezJahresertrag, ergebnisse.SpezJahresErtrag.ValueAndUnitInCurrentUnitSystem(2) + " " + Properties.Resources.RS_kWp);
      Table.ZweiSpalten(Properties.Resources.RS_Anlagennutzungsgrad, ergebnisse.PR.ValueAndUnitInCurrentUnitSystem(1));
      if (ModelClass.Instance.SystemData.HasConsumption)
      {
        Table.ZweiSpalten(Properties.Resources.RSEigenverbrauchsanteil, ergebnisse.ResultsVerbrauch.Eigenverbrauchsanteil.ValueAndUnitInCurrentUnitSystem(1));
      }
      if (ModelClass.Instance.SystemData.HasBatterySytem)
      {
        Table.ZweiSpalten(Properties.Resources.RS_Autarkiegrad, ergebnisse.ResultsVerbrauch.Solaredeckungsrate.ValueAndUnitInCurrentUnitSystem(1));
      }

      // Shading loss is shown only for 3D systems whose simulation has a non-empty model string
      // without shading.
      if (!ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow.Equals(string.Empty) && Has3D)
      {
        Table.ZweiSpalten(Properties.Resources.RS_ErtragsminderungDurchAbschattung, string.Format("{0} {1}", ergebnisse.ErtragsminderungDurchAbschattung.ValueInCurrentUnitSystem(1), ergebnisse.ErtragsminderungDurchAbschattung.UnitNamePerYearInCurrentUnitSystem));
      }

      // The emissions row is skipped when the value rounds to zero.
      if ((ergebnisse.Emissionseinsparung).Round(0) > 0)
      {
        Table.ZweiSpalten(Properties.Resources.RS_VermiedeneCO2Emissionen, string.Format("{0} {1}", (ergebnisse.Emissionseinsparung).Round(0).ToString("n0"), Properties.Resources.ReportWriter_ErgebnisseFuerUebersicht_kg_Jahr));
      }

      Table.Linie();
    }

    /// <summary>
    /// Writes the profit block of the overview: investment, return, payback or minimum runtime, net
    /// present value and cost of electricity, each only when visible.
    /// </summary>
    private void addOverviewEconomy()
    {
      if (!ShowInReport(ReportConfig.WirtschaftlichkeitUebersicht)) return;

      var economy = Data.EconomyData;
      Table.ZweiSpalten("", "");
      Table.ZweiSpalten("", "");
      Table.FettText(Properties.Resources.RS_IhrGewinn);
      Table.ZweiSpalten(Properties.Resources.RS_GesamteInvestitionskosten, economy.InvestitionskostenProJahr.Wert + " " + economy.InvestitionskostenProJahr.Unit);

      double fremdkapitalAnteil = ModelClass.Instance.EconomyModel.GetFremdkapitalAnteil(ModelClass.Instance.PVModule.GesamtGeneratorleistung);
      // The return row appears only when the borrowed share is below 1; its label is equity return
      // with borrowed capital and total return without it.
      if (fremdkapitalAnteil < 1)
      {
        string renditeText = economy.HatFremdkapital ? Properties.Resources.RS_Eigenkapitalrendite : Properties.Resources.RS_Gesamtkapitalrendite;
        Table.ZweiSpalten(renditeText, economy.Eigenkapitalrendite.Wert + " " + economy.Eigenkapitalrendite.Unit);
      }

      if (economy.Amortisationsdauer.Visible)
      {
        // When the credit runs longer than the payback period, the minimum runtime label and value
        // replace the payback label and value.
        string amortisationText = economy.isKreditlaufzeitLaengerAlsAmortisationsdauer ? Properties.Resources.RS_MindestlaufzeitDerAnlage : Properties.Resources.RS_Amortisationsdauer;
        string amortisationValue = economy.isKreditlaufzeitLaengerAlsAmortisationsdauer
          ? economy.Mindestlaufzeit.Wert + " " + economy.Mindestlaufzeit.Unit
          : economy.Amortisationsdauer.Wert + " " + economy.Amortisationsdauer.Unit;
        Table.ZweiSpalten(amortisationText, amortisationValue);
      }

      if (economy.Kapitalwert.Visible)
      {
        Table.ZweiSpalten(Properties.Resources.RS_Kapitalwert, economy.Kapitalwert.Wert);
      }

      if (economy.Stromgestehungskosten.Visible)
      {
        Table.ZweiSpalten(Properties.Resources.RS_Sromgestehungskosten, economy.Stromgestehungskosten.Wert);
      }

      Table.Linie();
    }

    /// <summary>
    /// Writes the simulation results: rows with an empty second column are bold headings, others
    /// show column 1 and column 2 on two lines in the value cell, then every results image with its
    /// caption.
    /// </summary>
    private void addOverviewAreas()
    {
      if (!ShowInReport(ReportConfig.Ergebnisse)) return;
      Table.Umbruch();
      Table.Zwischentitel(Properties.Resources.RS_Simulationsergebnisse);
      for (int i = 0; i < Data.SimulationsErgebnisse.Rows.Count; i++)
      {
        DataRow dr = Data.SimulationsErgebnisse.Rows[i];
        if (dr.ItemArray[1].ToString().IsEmpty())
        {
          Table.FettText(dr.ItemArray[0].ToString());
        }
        else
        {
          Table.ZweiSpalten(dr.ItemArray[0].ToString(), dr.ItemArray[1] + "\n" + dr.ItemArray[2]);
        }
      }
      foreach (KeyValuePair<Bitmap, string> keyValuePair in Data.SimulationsBilder)
      {
        Table.Bild(keyValuePair.Key);
        Table.Abbildungstext(string.Format(Properties.Resources.RS_Abbildung, keyValuePair.Value));
      }

      Table.Linie();
    }

    /// <summary>
    /// Sets the title variables, including the 1 or 0 title flag, before returning, so the template
    /// has them even when the title page is switched off.
    /// </summary>
    private void createReportTitle()
    {
      Table.Variable("Projekttitel", ModelClass.Instance.ProjectData.Projekttitel.Value);
      Table.Variable("AddTitle", ShowInReport(ReportConfig.Titel) ? 1 : 0);
      Table.Variable("FirmenLogoWidth", Data.FirmenlogoVisible);
      Table.Variable("Firmenlogo", Data.Firmenlogo);
      Table.Variable("report.Titelbild", ReportConfig.Titelbild);

      if (!ShowInReport(ReportConfig.Titel)) return;

      addTitlePageCompany();
      addTitlePageCustomer();
      addTitlePageProject();
    }

    /// <summary>
    /// The company part of the title page comes from the user data in IniObj; the logo is shown
    /// according to the logo visibility in Data.
    /// </summary>
    private void addTitlePageCompany()
    {
      Table.TitelblattZwischentitel(Properties.Resources.RS_Unternehmen);
      Table.TitelblattFettText(IniObj.Instance.UserData.Unternehmen);

      Table.Titelbild(Data.Firmenlogo, Data.FirmenlogoVisible);

      Table.TitelblattText(
          IniObj.Instance.UserData.Adresse1 +
          "\n" + IniObj.Instance.UserData.Adresse2 +
          "\n" + IniObj.Instance.UserData.Land +
          "\n" + IniObj.Instance.UserData.AnsprechpartnerText +
          ": " + IniObj.Instance.UserData.AnsprechpartnerOderLeertext +
          "\n" + IniObj.Instance.UserData.TelefonText +
          "\n" + IniObj.Instance.UserData.FaxText +
          "\n" + IniObj.Instance.UserData.MailText);

      Table.TitelblattLinie();
    }

    /// <summary>
    /// The customer part always passes a 2x2 placeholder image with the picture flag off.
    /// </summary>
    private void addTitlePageCustomer()
    {
      CustomerData customer = ModelClass.Instance.ProjectData.CustomerDetails;
      Table.TitelblattZwischentitel(Properties.Resources.RS_Kunde);
      Table.TitelblattFettText(customer.Unternehmen.Value);

      Table.Titelbild(new Bitmap(2, 2), false);

      Table.TitelblattText(
          ModelClass.Instance.ProjectData.KundenAdresse.Anschrift.Value.Replace("\n", "\n ") +
          "\n" + customer.AnsprechpartnerText +
          ": " + customer.Ansprechpartner.Value +
          "\n" + customer.TelefonText +
          "\n" + customer.FaxText +
          "\n" + customer.MailText);

      Table.TitelblattLinie();
    }

    /// <summary>
    /// Off-grid systems get the off-grid economy table, all others the standard one; both are
    /// followed by the cash flow table.
    /// </summary>
    private void createEconomy()
    {
      if (ModelClass.Instance.SystemData.OffGrid)
      {
        addOffGridEconomyTable();
        addCashFlowTable();
      }
      else
      {
        addEconomyTable();
        addCashFlowTable();
      }
    }

    /// <summary>
    /// Writes the economy analysis for grid-connected systems: system data, key figures, payment
    /// overview, tariff results per production tariff, direct marketing and economy images.
    /// </summary>
    private void addEconomyTable()
    {
      if (!ShowInReport(ReportConfig.Wirtschaftlichkeit)) return;

      var economy = Data.EconomyData;
      Table.Umbruch();
      Table.Zwischentitel(Properties.Resources.RS_Wirtschaftlichkeitsanalyse);
      Table.FettText(Properties.Resources.RS_Anlagendaten);
      Table.ZweiSpalten(Properties.Resources.RS_DegradierteNetzeinspeisungImErstenJahr, ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.NetzeinspeisungDegradiert.ValueAndUnitInCurrentUnitSystem(0));
      Table.ZweiSpalten(Properties.Resources.RS_PVGeneratorleistung, ModelClass.Instance.PVModule.GesamtGeneratorleistung.Round(1).ToString() + " " + Properties.Resources.RS_kWp);

      if (economy.InbetriebnahmeDerAnlage.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_InbetriebnahmederAnlage, economy.InbetriebnahmeDerAnlage.Wert);

      if (economy.Betrachtungszeitraum.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_Betrachtungszeitraum, economy.Betrachtungszeitraum.Wert + " " + economy.Betrachtungszeitraum.Unit);

      Table.FettText(Properties.Resources.RS_WirtschaftlicheKenngroessen);
      if (economy.Eigenkapitalrendite.Visible)
      {
        // The return row needs both its own visibility and a borrowed share below 1.
        double fremdkapitalAnteil = ModelClass.Instance.EconomyModel.GetFremdkapitalAnteil(ModelClass.Instance.PVModule.GesamtGeneratorleistung);
        if (fremdkapitalAnteil < 1)
        {
          string renditeText = economy.HatFremdkapital ? Properties.Resources.RS_Eigenkapitalrendite : Properties.Resources.RS_Gesamtkapitalrendite;
          Table.ZweiSpalten(renditeText, economy.Eigenkapitalrendite.Wert + " " + economy.Eigenkapitalrendite.Unit);
        }
      }

      if (economy.KumulierterCashFlow.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_KumulierterCashflow, economy.KumulierterCashFlow.Wert + " " + economy.KumulierterCashFlow.Unit);

      if (economy.Amortisationsdauer.Visible)
      {
        string amortisationText = economy.isKreditlaufzeitLaengerAlsAmortisationsdauer ? Properties.Resources.RS_MindestlaufzeitDerAnlage : Properties.Resources.RS_Amortisationsdauer;
        string amortisationValue = economy.isKreditlaufzeitLaengerAlsAmortisationsdauer
          ? economy.Mindestlaufzeit.Wert + " " + economy.Mindestlaufzeit.Unit
          : economy.Amortisationsdauer.Wert + " " + economy.Amortisationsdauer.Unit;
        Table.ZweiSpalten(amortisationText, amortisationValue);
      }

      Table.FettText(Properties.Resources.RS_Zahlungsuebersicht);
      // Within this method the off-grid check picks the label for the investment total.
      string investText = ModelClass.Instance.SystemData.OffGrid ? Properties.Resources.RS_SummeInvestitionkosten : Properties.Resources.RS_GesamteInvestitionskosten;
      Table.ZweiSpalten(investText, economy.InvestitionskostenProJahr.Wert + " " + economy.InvestitionskostenProJahr.Unit);
      // The absolute total is printed first, then the per-kWp value under the specific-cost
      // label.
      Table.ZweiSpalten(Properties.Resources.RS_SpezifischeKosten, economy.InvestitionskostenProKWp.Wert + " " + economy.InvestitionskostenProKWp.Unit);

      if (economy.Foerderungen.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_Foerderungen, economy.Foerderungen.Wert + " " + economy.Foerderungen.Unit);

      if (economy.Einmalzahlungen.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_Einmalzahlungen, economy.Einmalzahlungen.Wert + " " + economy.Einmalzahlungen.Unit);

      if (economy.SummeJaehrlicheKosten.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_JaehrlicheKosten, economy.SummeJaehrlicheKosten.Wert + " " + economy.SummeJaehrlicheKosten.Unit);

      if (economy.SummeSonstigeErlöseEinsparungen.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_SonstigeErlöseEinsparungen, economy.SummeSonstigeErlöseEinsparungen.Wert + " " + economy.SummeSonstigeErlöseEinsparungen.Unit);

      Table.FettText(Properties.Resources.RS_VerguetungUndErsparnisse);
      if (economy.EinspeiseverguetungImErstenJahr.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_GesamtverguetungImErstenJahr, economy.EinspeiseverguetungImErstenJahr.Wert + " " + economy.EinspeiseverguetungImErstenJahr.Unit);

      if (ModelClass.Instance.SystemData.HasConsumption)
        Table.ZweiSpalten(Properties.Resources.RS_ErsparnisseEmErstenJahr, economy.EinsparungAnStromkosten.Wert + " " + economy.EinsparungAnStromkosten.Unit);

      string indent = "    ";
      // The tariff index is also used to read the specific rates from the economy model lists, so
      // those lists must be in the same order as the tariff list.
      for (int tariffIndex = 0; tariffIndex < ModelClass.Instance.ProductionTariffList.ProductionTariffModels.Count; tariffIndex++)
      {
        ProductionTariffModel tariff = ModelClass.Instance.ProductionTariffList.ProductionTariffModels[tariffIndex];
        // Tariffs without results, or with feed-in, consumption and generation totals all zero,
        // are skipped entirely.
        if (tariff.Results == null ||
            (tariff.Results.FeedIn.Total == 0 && tariff.Results.Consumption.Total == 0 && tariff.Results.Generation.Total == 0))
          continue;

        Table.ZweiSpalten(string.Empty, string.Empty);
        Table.ZweiSpalten(tariff.FullName, string.Empty);
        Table.ZweiSpalten(indent + Properties.Resources.RS_Gueltigkeit, tariff.InUseFrom.ToShortDateString() + " - " + tariff.InUseUntil.ToShortDateString());

        // Each tariff block appears only when the tariff has range values and a non-zero
        // first-year payout; the price change row follows only when its factor is not zero.
        if (tariff.FeedInTariff.RangeValues.Count > 0 && tariff.Results.FeedIn.FirstYearWithPayout != 0)
        {
          string payout = string.Format("{0}", tariff.Results.FeedIn.FirstYearWithPayout.Round(2));
          string specific = string.Format("{0}", ModelClass.Instance.EconomyModel.SpezifischeEinspeiseverguetung[tariffIndex].Round(4));
          Table.ZweiSpalten(indent + Properties.Resources.RS_SpezifischeEinspeiseverguetung, specific + " " + economy.SpezifischeEinspeiseverguetung.Unit);
          Table.ZweiSpalten(indent + Properties.Resources.RS_Einspeiseverguetung, payout + " " + economy.JaehrlicheEinspeiseverguetung.Unit);
          if (ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung != 0)
            Table.ZweiSpalten(indent + Properties.Resources.RS_PreisaenderungsfaktorEinspeisevergütung, economy.PreisaenderungsFaktorEinspeiseverguetung.Wert + " " + economy.PreisaenderungsFaktorEinspeiseverguetung.Unit);
        }

        if (tariff.ConsumptionTariff.RangeValues.Count > 0 && tariff.Results.Consumption.FirstYearWithPayout != 0)
        {
          string specificText;
          string payoutText;
          string priceChangeText;
          double payoutValue;
          // A negative consumption payout is a levy: the levy labels are used and the sign is
          // flipped after rounding, e.g. -123.456 prints as 123.46.
          if (tariff.Results.Consumption.FirstYearWithPayout < 0)
          {
            specificText = Properties.Resources.RS_SpezifischeEigenverbrauchsabgabe;
            payoutText = Properties.Resources.RS_Eigenverbrauchsabgabe;
            priceChangeText = Properties.Resources.RS_PreisaenderungsfaktorEigenverbrauchsabgabe;
            payoutValue = -1 * tariff.Results.Consumption.FirstYearWithPayout.Round(2);
          }
          else
          {
            specificText = Properties.Resources.RS_SpezifischeEigenverbrauchsverguetung;
            payoutText = Properties.Resources.RS_Eigenverbrauchsverguetung;
            priceChangeText = Properties.Resources.RS_PreisaenderungsfaktorEigenverbrauchsverguetung;
            payoutValue = tariff.Results.Consumption.FirstYearWithPayout.Round(2);
          }

          string payout = string.Format("{0}", payoutValue);
          string specific = string.Format("{0}", ModelClass.Instance.EconomyModel.SpezifischeEigenverbrauchsverguetung[tariffIndex].Round(4));
          Table.ZweiSpalten(indent + specificText, specific + " " + economy.SpezifischeEigenverbrauchsverguetung.Unit);
          Table.ZweiSpalten(indent + payoutText, payout + " " + economy.JaehrlicheEigenverbrauchsverguetung.Unit);
          if (ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung != 0)
            Table.ZweiSpalten(indent + priceChangeText, economy.PreisaenderungsFaktorEigenverbrauchsverguetung.Wert + " " + economy.PreisaenderungsFaktorEigenverbrauchsverguetung.Unit);
        }

        if (tariff.GenerationTariff.RangeValues.Count > 0 && tariff.Results.Generation.FirstYearWithPayout != 0)
        {
          string payout = string.Format("{0}", tariff.Results.Generation.FirstYearWithPayout.Round(2));
          string specific = string.Format("{0}", ModelClass.Instance.EconomyModel.SpezifischeErzeugungssverguetung[tariffIndex].Round(4));
          Table.ZweiSpalten(indent + Properties.Resources.RS_SpezifischeGrundverguetung, specific + " " + economy.SpezifischeErzeugungssverguetung.Unit);
          Table.ZweiSpalten(indent + Properties.Resources.RS_Grundverguetung, payout + " " + economy.JaehrlicheErzeugungsverguetung.Unit);
          if (ModelClass.Instance.EconomyModel.PreisaenderungsFaktorGrundverguetung != 0)
            Table.ZweiSpalten(indent + Properties.Resources.RS_PreisaenderungsfaktorGrundverguetung, economy.PreisaenderungsFaktorGrundverguetung.Wert + " " + economy.PreisaenderungsFaktorGrundverguetung.Unit);
        }
      }

      // The direct marketing block appears only when its annual payment is positive.
      if (ModelClass.Instance.EconomyModel.JaehrlicheVerguetungAusDirektvermarktung > 0)
      {
        Table.ZweiSpalten(string.Empty, string.Empty);
        Table.ZweiSpalten(Properties.Resources.RS_VerguetungDurchDirektvermarktung, string.Empty);
        Table.ZweiSpalten(indent + Properties.Resources.RS_PreisfuerDirektvermarktetenStrom, economy.SolarElectricityMarketPrice.Wert + " " + economy.SolarElectricityMarketPrice.Unit);
        Table.ZweiSpalten(indent + Properties.Resources.RS_JaehrlicheVerguetungAusDirektvermarktung, economy.JaehrlicheVerguetungAusDirektvermarktung.Wert + " " + economy.JaehrlicheVerguetungAusDirektvermarktung.Unit);
      }

      foreach (KeyValuePair<Bitmap, string> keyValuePair in economy.Bilder)
      {
        Table.Bild(keyValuePair.Key);
        Table.Abbildungstext(string.Format(Properties.Resources.RS_Abbildung, keyValuePair.Value));
      }

      Table.Linie();
    }

    /// <summary>
    /// Writes the off-grid economy: period, product counts over the lifetime, fuel costs when there
    /// is a backup generator, total investment and cost per kWh.
    /// </summary>
    private void addOffGridEconomyTable()
    {
      if (!ShowInReport(ReportConfig.Wirtschaftlichkeit)) return;

      var economy = Data.EconomyData;
      Table.Umbruch();
      Table.Zwischentitel(Properties.Resources.RS_Wirtschaftlichkeitsanalyse);
      Table.FettText(Properties.Resources.RS_Anlagendaten);
      if (economy.Betrachtungszeitraum.Visible)
        Table.ZweiSpalten(Properties.Resources.RS_Betrachtungszeitraum, economy.Betrachtungszeitraum.Wert + " " + economy.Betrachtungszeitraum.Unit);

      Table.FettText(Properties.Resources.RS_Anzahl_Systemkomponeten);
      Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + Properties.Resources.RS_Module, countProducts(TypeOfProduct.PvModule).ToString());
      Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + Properties.Resources.RS_WechselrichterPlural, countProducts(TypeOfProduct.Solarwechselrichter).ToString());
      Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + Properties.Resources.RS_BatterieWRplural, countProducts(TypeOfProduct.Batteriewechselrichter).ToString());
      Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + Properties.Resources.RS_Batterien, countProducts(TypeOfProduct.Batterie).ToString());

      // Both branches write the same bold heading; only the backup generator branch adds the
      // generator count and the fuel cost row.
      if (ModelClass.Instance.SystemData.HasBackUpGenerator)
      {
        Table.ZweiSpalten(Properties.Resources.RS_Anzahl + " " + Properties.Resources.RS_Zusatzgeneratoren, countProducts(TypeOfProduct.Zusatzgenerator).ToString());
        Table.FettText(Properties.Resources.RS_Wirtschaftlichkeitsanalyse);
        Table.ZweiSpalten(Properties.Resources.RS_Brennstoffkosten, ModelClass.Instance.EconomyOffGridModel.JahresBrennstoffkosten.ToCurrencyString() + " / " + Properties.Resources.RS_Jahr);
      }
      else
      {
        Table.FettText(Properties.Resources.RS_Wirtschaftlichkeitsanalyse);
      }

      Table.ZweiSpalten(Properties.Resources.RS_SummeInvestitionkosten, ModelClass.Instance.EconomyOffGridModel.Gesamtkosten.ToCurrencyString());
      Table.ZweiSpalten(Properties.Resources.RS_SpezifischeKosten, ModelClass.Instance.EconomyOffGridModel.SpezKosten.ToCurrencyString() + "/kWh");
      Table.Linie();
    }

    /// <summary>
    /// Sums the count each matching product returns for the economy period, so a replaced product
    /// adds more than one. Example: two battery products that each return 2 give 4.
    /// </summary>
    private int countProducts(TypeOfProduct aType)
    {
      int count = 0;
      foreach (ProduktMitPreis product in ModelClass.Instance.EconomyOffGridModel.ProdukteMitPreis)
      {
        if (product.TypeOfProduct == aType)
          count += product.AnzahlLebensdauer(ModelClass.Instance.EconomyOffGridModel.Betrachtungszeitraum.Value);
      }
      return count;
    }

    /// <summary>
    /// Writes the cash flow table in blocks of five years; when the economy section or the table is
    /// hidden, only an empty six-column title row is written.
    /// </summary>
    private void addCashFlowTable()
    {
      if (!ShowInReport(ReportConfig.Wirtschaftlichkeit) || !Data.EconomyData.CashFlowTableVisible)
      {
        Table.SechsTitel(string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty);
        return;
      }

      Table.Umbruch();
      Table.Zwischentitel(Properties.Resources.RS_CashFlowTabelle);
      // With no yearly totals an empty title row is written and the loop below exits on its first
      // pass.
      if (Data.EconomyData.CashFlowTable.TotalAnnualCashFlow.Count == 0)
      {
        Table.SechsTitel(string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty);
      }

      // At most 100 blocks, i.e. 500 years. With 12 yearly entries, blocks start at index 0, 5 and
      // 10 and the loop breaks at 15.
      for (int block = 0; block < 100; block++)
      {
        int firstIndex = block * 5;
        if (firstIndex >= Data.EconomyData.CashFlowTable.TotalAnnualCashFlow.Count) break;

        int year = firstIndex + 1;
        // The first year title is always filled; the others come from getYearTitle and stay empty
        // past the last year. For the block at index 10 with 12 years, the titles are years 11 and
        // 12 and three empty cells.
        Table.SechsTitel(Properties.Resources.RS_Position, string.Format("{0} {1}", Properties.Resources.RS_Jahr, year),
                         getYearTitle(year + 1), getYearTitle(year + 2), getYearTitle(year + 3), getYearTitle(year + 4));

        // Only positions that have a value for the block's first year are written; missing later
        // years in a row become empty cells.
        foreach (Position position in Data.EconomyData.CashFlowTable.Positionsliste.Where(p => firstIndex < p.Count))
        {
          Table.SechsSpalten(position.BeschreibenderText, position[firstIndex], getCashFlowValue(firstIndex + 1, position),
                             getCashFlowValue(firstIndex + 2, position), getCashFlowValue(firstIndex + 3, position), getCashFlowValue(firstIndex + 4, position));
        }

        Position total = Data.EconomyData.CashFlowTable.TotalAnnualCashFlow;
        // If the total, cumulative or credit row is shorter than the block start, that row and the
        // ones after it in this block are skipped.
        if (firstIndex >= total.Count) continue;
        Table.SechsSummenZeile(total.BeschreibenderText, total[firstIndex], getCashFlowValue(firstIndex + 1, total),
                               getCashFlowValue(firstIndex + 2, total), getCashFlowValue(firstIndex + 3, total), getCashFlowValue(firstIndex + 4, total));

        Position cumulative = Data.EconomyData.CashFlowTable.CumulativeCashFlow;
        if (firstIndex >= cumulative.Count) continue;
        Table.SechsSpalten(cumulative.BeschreibenderText, cumulative[firstIndex], getCashFlowValue(firstIndex + 1, cumulative),
                           getCashFlowValue(firstIndex + 2, cumulative), getCashFlowValue(firstIndex + 3, cumulative), getCashFlowValue(firstIndex + 4, cumulative));

        Position cumulativeWithCredit = Data.EconomyData.CashFlowTable.CumulativeCashFlowIncludingCredit;
        if (firstIndex >= cumulativeWithCredit.Count) continue;
        Table.SechsSpalten(cumulativeWithCredit.BeschreibenderText, cumulativeWithCredit[firstIndex], getCashFlowValue(firstIndex + 1, cumulativeWithCredit),
                           getCashFlowValue(firstIndex + 2, cumulativeWithCredit), getCashFlowValue(firstIndex + 3, cumulativeWithCredit), getCashFlowValue(firstIndex + 4, cumulativeWithCredit));
      }

      // The footnote text is stored with a literal backslash-n, which is turned into real line
      // breaks here.
      Table.Fusszeile(Properties.Resources.RS_HinweisDegradationUndPreissteigerungsraten.Replace("\\n", Environment.NewLine));
    }

    /// <summary>
    /// Returns the value at the index, or an empty cell when the position has fewer years.
    /// </summary>
    private string getCashFlowValue(int aIndex, IList<string> aPosition)
    {
      return aIndex < aPosition.Count ? aPosition[aIndex] : string.Empty;
    }

    /// <summary>
    /// A year gets a title only if it is no greater than the number of yearly totals; e.g. with 12
    /// totals year 12 is titled and year 13 is empty.
    /// </summary>
    private string getYearTitle(int aYear)
    {
      return aYear < Data.EconomyData.CashFlowTable.TotalAnnualCashFlow.Count + 1
        ? string.Format("{0} {1}", Properties.Resources.RS_Jahr, aYear)
        : string.Empty;
    }

    /// <summary>
    /// Returns the unit text of the first entry whose key equals the field name.
    /// </summary>
    private string getTupelWert(IEnumerable<TupelViewModel<string, string>> list, string fieldName)
    {
      return list.FirstOrDefault(tvm => tvm.Value1.Equals(fieldName)).Value2;
    }

    /// <summary>
    /// A roof plan belongs to an area only when the roof plan switch is on and the area at that
    /// index is a roof.
    /// </summary>
    private bool wantsRoofplan(int aIndex)
    {
      return ShowInReport(ReportConfig.Dachplan) && ModelClass.Instance.PVModule.Modulfelder[aIndex].IsRoof;
    }

    /// <summary>
    /// Writes one data sheet per group of identical modules; the first area's module stands for the
    /// group and is stored in module before the helper calls.
    /// </summary>
    private void addModuleTable()
    {
      if (!ShowInReport(ReportConfig.DatenblattPv)) return;

      foreach (IGrouping<Guid, ModuleArea> sameMObj in ModelClass.Instance.PVModule.Modulliste)
      {
        Table.Umbruch();
        module = sameMObj.ElementAt(0).Modul;
        createModuleNameTable();
        createModuleCellDataTable();
        createModuleMechanicalDataTable();
        createModuleElectricalDataTable();
        createModuleTestParameterTable();
        addModuleInformationTable();
        Table.Linie();
      }
    }

    private void createModuleCellDataTable()
    {
      Table.FettText(Properties.Resources.RS_ElektrischeDaten);
      getModuleValue(ProductManagerFieldNames.ModCellType, module.PV_CellType);
      // Each row takes its label and unit from the module's product attribute by field name; flags
      // are converted to yes or no text.
      getModuleValue(ProductManagerFieldNames.ModOnlyTransformerInverter, Convert.ToBoolean(module.OnlyTransformerInverter).ToYesNoString());
      getModuleValue(ProductManagerFieldNames.ModCellCount, module.CellCount);
      getModuleValue(ProductManagerFieldNames.ModDiodeCount, module.DiodeCount);
    }

    private void addModuleInformationTable()
    {
      Table.FettText(Properties.Resources.RS_Weiteres);
      getModuleValue(ProductManagerFieldNames.ModVoltageCoefficient,
                     Convert.ToDouble(module.VoltageCoefficient).Round(2));
      getModuleValue(ProductManagerFieldNames.ModCurrentCoefficient, 
                     Convert.ToDouble(module.CurrentCoefficient).Round(2));
      // Coefficients stored as fractions, such as the power coefficient and IAM, are multiplied by
      // 100 before rounding.
      getModuleValue(ProductManagerFieldNames.ModOutputpowerCoefficient,
                     (Convert.ToDouble(module.OutputpowerCoefficient) * 100).Round(2));
      getModuleValue(ProductManagerFieldNames.ModIam, 
                     (Convert.ToDouble(module.IAM) * 100).Round(0));
      getModuleValue(ProductManagerFieldNames.ModMaxSysVoltage, 
                     Convert.ToDouble(module.MaxSysVoltage).Round(1));
      getModuleValue(ProductManagerFieldNames.ModDesCap,
                     Convert.ToDouble(module.ModCap).Round(1));
      getModuleValue(ProductManagerFieldNames.ModAlphaAbsorption,
                     Convert.ToDouble(module.AlphaAbsorption * 100).Round(1));
      getModuleValue(ProductManagerFieldNames.ModReflectivityEmission,
                     Convert.ToDouble(module.EpsilonEmisson * 100).Round(1));
    }

    /// <summary>
    /// The heading notes calculated values when standard part-load operation is set; the source row
    /// names the standard model used or the manufacturer's own values.
    /// </summary>
    private void createModuleTestParameterTable()
    {
      bool standardPartLoadOperation = Convert.ToBoolean(module.StandardPartLoadOperation);
      Table.FettText(Properties.Resources.RS_Teillastkennwerte + (standardPartLoadOperation ? "\n" + Properties.Resources.RS_berechnet + "\n" : ""));
      Table.ZweiSpalten(Properties.Resources.RS_Quelle_der_Werte, standardPartLoadOperation 
                               ? Properties.Resources.RS_Standard + "\n" + (module.IsZweiDiodenModell ? Properties.Resources.RS_Teillast_ZweiDioden : Properties.Resources.RS_Teillast_PVSOL) + "\n" : 
                                 Properties.Resources.RS_Hersteller_Eigene);
      bool zweidiodenModell = module.IsZweiDiodenModell;
      // The two-diode model lists its diode parameters with two decimals; the other model lists
      // its second measuring point values rounded to four decimals and the irradiance without
      // decimals.
      if (zweidiodenModell)
      {
        getModuleValue(ProductManagerFieldNames.ModRs,           (Convert.ToDouble(module.Rs)).ToString("F2"));
        getModuleValue(ProductManagerFieldNames.ModRp,           (Convert.ToDouble(module.Rp)).ToString("F2"));
        getModuleValue(ProductManagerFieldNames.ModCsiAmCsvReal, (Convert.ToDouble(module.CS1)).ToString("F2"));
        getModuleValue(ProductManagerFieldNames.ModCsiAmCsvMod,  (Convert.ToDouble(module.CS2)).ToString("F2"));
        getModuleValue(ProductManagerFieldNames.ModC1,           (Convert.ToDouble(module.C1)).ToString("F2"));
        getModuleValue(ProductManagerFieldNames.ModC2,           (Convert.ToDouble(module.C2)).ToString("F2"));
        getModuleValue(ProductManagerFieldNames.ModIph,          (Convert.ToDouble(module.Iph)).ToString("F2"));
      }
      else
      {
        getModuleValue(ProductManagerFieldNames.ModG2,  Convert.ToDouble(module.G2).Round(0));
        getModuleValue(ProductManagerFieldNames.ModUmpp2, Convert.ToDouble(module.Umpp2).Round(4));
        getModuleValue(ProductManagerFieldNames.ModImpp2, Convert.ToDouble(module.Impp2).Round(4));
        getModuleValue(ProductManagerFieldNames.ModUoc2, Convert.ToDouble(module.Uoc2).Round(4));
        getModuleValue(ProductManagerFieldNames.ModIsc2, Convert.ToDouble(module.Isc2).Round(4));
      }
    }

    private void createModuleElectricalDataTable()
    {
      Table.FettText(Properties.Resources.RS_Kennwerte_bei_STC);
      getModuleValue(ProductManagerFieldNames.ModMppVoltage,
                     Convert.ToDouble(module.MPP_Voltage).Round(2));
      getModuleValue(ProductManagerFieldNames.ModMppCurrent,
                     Convert.ToDouble(module.MPP_Current).Round(2));
      getModuleValue(ProductManagerFieldNames.ModMaxPower,
                     Convert.ToDouble(module.SpecifiedOutputPower).Round(2));
      getModuleValue(ProductManagerFieldNames.ModOpenCircuitVoltage,
                     Convert.ToDouble(module.OpenCircuitVoltage).Round(2));
      getModuleValue(ProductManagerFieldNames.ModShortCircuitCurrent,
                     Convert.ToDouble(module.ShortCircuitCurrent).Round(2));
      // The tolerance of the maximum power is read from IncreaseU0 and shown as a percentage.
      getModuleValue(ProductManagerFieldNames.ModTolerenceRangeOfMaxPower,
                     (Convert.ToDouble(module.IncreaseU0)*100).Round(2));
    }

    /// <summary>
    /// Reads the product attribute from the type of the module's underlying object and returns the
    /// description of the first field with this name; no match makes ElementAt throw, which aborts
    /// the report through createReport.
    /// </summary>
    private string getModuleProperty(string a)
    {
      var att = (AlsavexProduct3Attribute)Attribute.GetCustomAttribute(module.GetObject().GetType(), typeof(AlsavexProduct3Attribute));
      var loeChedmWhatever = att.GetFieldInfo();
      return loeChedmWhatever.Where(p => p.FieldName.Equals(a)).ElementAt(0).FieldDescription;
    }

    private string getModuleUnit(string a)
    {
      var att = (AlsavexProduct3Attribute)Attribute.GetCustomAttribute(module.GetObject().GetType(), typeof(AlsavexProduct3Attribute));
      var loeChedmWhatever = att.GetFieldInfo();
      string u = loeChedmWhatever.Where(p => p.FieldName.Equals(a)).ElementAt(0).FieldUnit;
      // A unit equal to the not-available text is dropped, so the row shows only the value and a
      // trailing space.
      if (u == Properties.Resources.RS_NA)
        u = string.Empty;
      return u;
    }

    /// <summary>
    /// Writes a module row as the field description and the value followed by its unit.
    /// </summary>
    private void getModuleValue(string a, object b)
    {
      Table.ZweiSpalten(getModuleProperty(a), string.Format("{0} {1}", b, getModuleUnit(a)));
    }

    private void createModuleMechanicalDataTable()
    {
      Table.FettText(Properties.Resources.RS_MechanischeDaten);
      getModuleValue(ProductManagerFieldNames.ModWidth, module.Width);
      getModuleValue(ProductManagerFieldNames.ModHeight, module.Height);
      getModuleValue(ProductManagerFieldNames.ModDepthOfPanel, module.DepthOfPanel);
      getModuleValue(ProductManagerFieldNames.ModWidthOfFrame, module.WidthOfFrame);
      getModuleValue(ProductManagerFieldNames.ModWeight, module.Weight);
      getModuleValue(ProductManagerFieldNames.ModFramed, Convert.ToBoolean(module.Framed).ToYesNoString());
    }

    private void createModuleNameTable()
    {
      Table.Zwischentitel(string.Format("{0} {1}", Properties.Resources.RS_PVModul, module.Name));
      Table.ZweiSpalten(Properties.Resources.RS_Hersteller, module.Company.Name);
      getModuleValue(ProductManagerFieldNames.AvailableField, Convert.ToBoolean(module.IsAvailable).ToYesNoString());
    }

    /// <summary>
    /// Both inverter lookups take the first entry of the inverter's field list with this name and
    /// throw when there is none, like the module lookups.
    /// </summary>
    private string getInvProperty(string a)
    {
      return itt.ProductFieldList.Where(p => p.FieldName.Equals(a)).ElementAt(0).FieldDescription;
    }

    private string getInvUnit(string a)
    {
      return itt.ProductFieldList.Where(p => p.FieldName.Equals(a)).ElementAt(0).FieldUnit;
    }

    /// <summary>
    /// Writes an inverter row as the field description and the value followed by its unit.
    /// </summary>
    private void addInvMatchingRow(string a, object b)
    {
      Table.ZweiSpalten(getInvProperty(a), string.Format("{0} {1}", b, getInvUnit(a)));
    }

    /// <summary>
    /// Releases only the print module; bitmaps handed to the table are not disposed here.
    /// </summary>
    public void Dispose()
    {
      printModule.Dispose();
    }
  }
}
