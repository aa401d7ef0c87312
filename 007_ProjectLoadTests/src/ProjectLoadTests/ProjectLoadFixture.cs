/*
 * Builds regional template projects from one base project. SetUp sets program paths and unit
 * conversion, puts a fresh copy in place of the user database, and initialises the IoC container;
 * both tariff helpers use the PvDbContext it resolves, so SetUp must run first. The test loads the
 * base project once for each RegionalTemplate value that has a matching subfolder. On the shared
 * ModelClass.Instance it adjusts connection limits, tariffs, UI culture and site data for that
 * region, then saves the project into that subfolder. The tariff helpers read a tariff by database
 * id, register it with Save, and map its view model onto the model type the project stores.
 */
using System;
using System.IO;
using System.Linq;
using System.Globalization;
using System.Threading;
using System.Xml.Serialization;

using NUnit.Framework;
using AutoMapper;

using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;

using QuareTix.PV.Main;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Serialization;

using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Serialization;
using QuareTix.PV.Main.TranslationServices;
using QuareTix.PV.Main.Units;

using QuareTix.PV.IoC;
using QuareTix.PV.Calculation;
using QuareTix.PV.ViewModels;

using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using System.Runtime.CompilerServices;

namespace ProjectLoadTests
{
    /// <summary>
    /// RequiresSTA makes NUnit run these tests on a single-threaded apartment thread.
    /// </summary>
    [TestFixture, RequiresSTA]
    class ProjectLoadFixture
    {
        /// <summary>
        /// Resolved at the end of SetUp; both tariff helpers build their TariffService on it, so
        /// they rely on SetUp having run.
        /// </summary>
        private PvDbContext dbContext;

        [SetUp, MethodImpl(MethodImplOptions.NoInlining)]
        public void SetUpEnvironment()
        {
            // CreateDirectories runs last, after the program values, the temp paths adapted to the
            // PVGIS_Deutschland folder and the config values have been set.
            var configController = new ConfigController();

            configController.SetProgramValues();
            configController.AdaptTempPathes(@"PVGIS_Deutschland");
            configController.SetConfigValues();
            configController.CreateDirectories();

            // Both Load switches are turned off before any project is loaded; the test turns
            // Synchronise off again itself.
            Load.WithMessageBox = false;
            Load.Synchronise = false;

            // The converter reads its definitions from a path relative to the working directory,
            // and the first unit system in the list becomes the current one.
            UnitConvert.Repository = new UnitConverterRepository(@"InitialData\unit_conversion.xml");
            UnitSystems.CurrentSystemId = UnitSystems.Systems[0].ID;

            // File.Copy below does not overwrite, so an old user database must be deleted and its
            // directory must exist, or the copy throws.
            if (File.Exists(ConfigInfo.DbUserPath))
            {
                File.Delete(ConfigInfo.DbUserPath);
            }
            if (!Directory.Exists(ConfigInfo.DbUserDir))
            {
                Directory.CreateDirectory(ConfigInfo.DbUserDir);
            }

            File.Copy(ConfigInfo.DbConfigPath, ConfigInfo.DbUserPath);

            string sdfPath = @"AppDataCollection\QuareTix.PV.sdf";

            // This copy overwrites its target, so an SDF left from an earlier run is replaced; the
            // AppDataCollection directory must already exist or File.Copy throws.
            File.Copy(@"PVSOLInstallFiles\QuareTix.PV.sdf", sdfPath, true);

            var cfg = new IoCFactoryConfiguration();
            cfg.SdfFilePath = sdfPath;
            cfg.ExeName = Path.GetFileNameWithoutExtension(ProgramInfo.ExeName);
            // Initzialize is called before Resolve, so the context is built from this SDF path and
            // exe name.
            IoCFactory.Initzialize(cfg);
            dbContext = IoCFactory.Resolve<PvDbContext>();

        }

        [Test, MethodImpl(MethodImplOptions.NoInlining)]
        public void VerifyRegionalTemplates()
        {
            Load.Synchronise = false;
            string path = @"PVGIS_Deutschland\";

            // With folder empty, path stays PVGIS_Deutschland\ and convertTo1Ph is false, so none
            // of the folder-specific settings below take effect.
            var folder = string.Empty;

            bool convertTo1Ph = folder == @"Gesamte Welt\Berlin\";

            if (!string.IsNullOrEmpty(folder))
            {
                path = string.Format(@"PVGIS_Deutschland\{0}", folder);
            }

            // With the empty folder this is PVGIS_Deutschland\Test_Projekt.a2cloud, relative to
            // the working directory.
            string pathNew = path + @"Test_Projekt.a2cloud";

            Assert.IsTrue(File.Exists(pathNew), string.Format(@"The file {0} not exists" , pathNew));

            // With folder empty, only this branch sets the program id; the other comparisons all
            // name different subfolders.
            if (folder == string.Empty)
            {
                ProgramInfo.ProgrammId = UsedProgram.programm_deutschland;
            }
            if (convertTo1Ph)
            {
                ProgramInfo.ProgrammId = UsedProgram.programm_deutschland_ökostrom;
            }
            if (folder == @"Asiatische Arabische Halbinsel\Abu Dhabi\")
            {
                ProgramInfo.ProgrammId = UsedProgram.programm_deutschland_arabische_halbinsel;
            }
            if (folder == @"CIS, Nerdliche UDSSR\Moskau\")
            {
                ProgramInfo.ProgrammId = UsedProgram.programm_deutschland_moskau;
            }
            if (folder == @"CIS, Nerdliche UDSSR\St.Petersburg\")
            {
                ProgramInfo.ProgrammId = UsedProgram.programm_deutschland;
            }
            if (folder == @"Westasien\Mumbai\")
            {
                ProgramInfo.ProgrammId = UsedProgram.programm_deutschland_indien;
            }
            if (folder == @"Gesamte Welt\Freiburg\")
            {
                ProgramInfo.ProgrammId = UsedProgram.programm_deutschland;
            }

            // A value is skipped unless a subfolder named by its ToString exists under path, so
            // only the regions that have a prepared folder are written.
            var arrReg = Enum.GetValues(typeof(RegionalTemplate));
            foreach (RegionalTemplate code in arrReg)
            {
                if (!Directory.Exists(path + code + @"\"))
                {
                    continue;
                }

                // The base file is loaded again on every pass, and m is read after the load, so it
                // refers to the model this load produced.
                Load.LoadProject(pathNew);
                var m = ModelClass.Instance;

                // The single-phase conversion sets a fixed system id and empties the module fields
                // and inverter connections.
                if (convertTo1Ph)
                {
                    m.SystemData.ID = @"f18bd62b-c96f-4d06-8e34-8be90eafd69d";
                    m.PVModule.Modulfelder.Clear();
                    m.InverterData.Verschaltungen.Clear();
                }

                // Applied to every region before its branch: a fixed meteo file, no model string
                // or commissioning date, 1000 V maximum system voltage with that check off, and
                // the unbalanced load the template's UnbalancedLoad returns.
                m.Meteo.SetMeteoFile(@"PVGIS_Deutschland\Furtwangen_PVGIS.MET");
                m.Result.SimulationResults.ModelString = string.Empty;
                m.ProjectData.InbetriebnahmeDatum = null;

                m.InverterData.Verschaltungsgrenzen.MaxSystemSpannung.Value = 1000;
                m.InverterData.Verschaltungsgrenzen.IstMaxSystemSpannung = false;
                m.InverterData.Verschaltungsgrenzen.Schieflast.Value = code.UnbalancedLoad();

                // For DEU, both limit checks are off, all absolute and relative inverter limits
                // are zeroed, and the German default tariffs apply with a market price of 0.
                if (code == RegionalTemplate.DEU)
                {
                    m.InverterData.Verschaltungsgrenzen.IstSchieflast = false;
                    m.InverterData.Verschaltungsgrenzen.IstMaxSystemSpannung = false;
                    m.InverterData.Verschaltungsgrenzen.AbsMaxIwr.Value = 0;
                    m.InverterData.Verschaltungsgrenzen.RelMaxIwr.Value = 0;
                    m.InverterData.Verschaltungsgrenzen.AbsMinMppUFaktor.Value = 0;
                    m.InverterData.Verschaltungsgrenzen.RelMinMppUFaktor.Value = 0;
                    m.InverterData.Verschaltungsgrenzen.AbsMaxMppUFaktor.Value = 0;
                    m.InverterData.Verschaltungsgrenzen.RelMaxMppUFaktor.Value = 0;

                    // Only the first production tariff is replaced, so the loaded project must
                    // already hold at least one.
                    m.ProductionTariffList.ProductionTariffModels[0] = GetProductionTariffById(DBQuareTixDefaults.ProductionTariff);
                    m.DemandTariffModel = GetDemandTariffById(DBQuareTixDefaults.DemandTariff);
                    m.EconomyModel.SolarElectricityMarketPrice = 0;
                    m.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum = true;
                }
                if (code == RegionalTemplate.AUT)
                {
                    // The UI culture is never reset, so later iterations on this thread keep it
                    // unless another branch sets one; the DEU branch sets none.
                    Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(TranslationLanguageList.Language.de_AT.ToString());
                    m.InverterData.Verschaltungsgrenzen.IstSchieflast = true;
                    m.InverterData.Verschaltungsgrenzen.Schieflast.Value = code.UnbalancedLoad();
                    m.ProductionTariffList.ProductionTariffModels[0] = GetProductionTariffById(DBQuareTixDefaults.ProductionTariffAUT);
                    m.DemandTariffModel = GetDemandTariffById(DBQuareTixDefaults.DemandTariffAUT);
                    // Austria is the only region here that sets a nonzero market price, 0.10; GBR
                    // and USA keep the loaded value.
                    m.EconomyModel.SolarElectricityMarketPrice = 0.10f;
                    m.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum = true;
                }
                if (code == RegionalTemplate.GBR)
                {
                    // For GBR, the unbalanced-load check is on and the UK default tariffs apply
                    // under the en-GB culture.
                    Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(TranslationLanguageList.Language.en_GB.ToString());
                    m.InverterData.Verschaltungsgrenzen.IstSchieflast = true;
                    m.InverterData.Verschaltungsgrenzen.Schieflast.Value = code.UnbalancedLoad();
                    m.ProductionTariffList.ProductionTariffModels[0] = GetProductionTariffById(DBQuareTixDefaults.ProductionTariffUK);
                    m.DemandTariffModel = GetDemandTariffById(DBQuareTixDefaults.DemandTariffUK);
                    m.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum = true;
                }
                if (code == RegionalTemplate.USA)
                {
                    Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(TranslationLanguageList.Language.en_US.ToString());
                    m.InverterData.Verschaltungsgrenzen.IstSchieflast = false;
                    // For USA, the unbalanced-load check is off, but its value is still fixed at
                    // 4.6.
                    m.InverterData.Verschaltungsgrenzen.Schieflast.Value = 4.6;

                    m.ProductionTariffList.ProductionTariffModels[0] = GetProductionTariffById(DBQuareTixDefaults.ProductionTariffUSA);
                    m.DemandTariffModel = GetDemandTariffById(DBQuareTixDefaults.DemandTariffUSA);
                    m.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum = true;

                    // For USA, the site ZIP code is set, the maximum system voltage check is on at
                    // 600 V with NEC temperatures, and the grid is single-phase at 120 V.
                    m.ProjectData.AnlagenStandort.ZIPCode.Value = @"66061";
                    m.InverterData.Verschaltungsgrenzen.IstMaxSystemSpannung = true;
                    m.InverterData.Verschaltungsgrenzen.MaxSystemSpannung.Value = 600;
                    m.InverterData.Verschaltungsgrenzen.NecTemperatures = true;
                    m.ACNetz.NetzSpannung.Value = 120;
                    m.ACNetz.AnzahlPhasen.Value = 1;

                    // Cable and tilt values go to the first cable entry and the first module
                    // field, so the base project needs at least one of each.
                    if (folder == string.Empty)
                    {
                        m.KabelData.Kabelliste[0].QuerschnittAc.Value = 10;
                        m.KabelData.Kabelliste[0].KabellaengeAc.Value = 6;
                        foreach (MppKabel cable in m.KabelData.Kabelliste[0].MppKabelListe)
                        {
                            cable.QuerschnittDc.Value = 6;
                            cable.QuerschnittDc.Value = 6;
                            cable.KabellaengeDc.Value = 18;
                            cable.KabellaengeString.Value = 12;
                        }
                        m.PVModule.Modulfelder[0].ModulneigungDirekteEingabe.Value = 22;
                    }
                }

                // For example, code USA gives PVGIS_Deutschland\USA\.
                var newPath = path + code + @"\";

                // The roof file is only used for the single-phase conversion; File.Copy there does
                // not overwrite, so it throws if RoofPath already exists.
                if (convertTo1Ph)
                {               
                    if (!Directory.Exists(ConfigInfo.Visu3DDir))
                    {
                        Directory.CreateDirectory(ConfigInfo.Visu3DDir);
                    }
                    var roof = @"Visu3D\DefaultRoof.rsf";
                    if (File.Exists(roof))
                    {
                        File.Copy(roof, ConfigInfo.RoofPath);

                        // Side labels and the view name are replaced with resource strings for the
                        // current UI culture before the file is written back.
                        Roof2D p;
                        using (var myReader = new StreamReader(ConfigInfo.RoofPath))
                        {
                            var mySerializer = new XmlSerializer(typeof(Roof2D));
                            p = mySerializer.Deserialize(myReader) as Roof2D;
                            p.Projektdaten.s_links = QuareTix.PV.Main.Properties.Resources.RS_GiebelseiteWest;
                            p.Projektdaten.s_oben = QuareTix.PV.Main.Properties.Resources.RS_First;
                            p.Projektdaten.s_rechts = QuareTix.PV.Main.Properties.Resources.RS_GiebelSeiteOst;
                            p.Projektdaten.s_unten = QuareTix.PV.Main.Properties.Resources.RS_Traufe;
                            p.Roof.RoofItem.Name = QuareTix.PV.Main.Properties.Resources.RS_Dachansicht;
                        }
                        // The reader's using block has already closed the file, so the same path
                        // can be opened again; StreamWriter truncates it before serialising.
                        using (var myWriter = new StreamWriter(ConfigInfo.RoofPath))
                        {
                            var mySerializer = new XmlSerializer(typeof(Roof2D));
                            mySerializer.Serialize(myWriter, p);
                        }
                    }
                }

                // For example, the AUT pass writes PVGIS_Deutschland\AUT\Test_Projekt.a2cloud.
                Save.SaveProject(Path.Combine(newPath, Path.GetFileName(pathNew)));
            }
        }

        /// <summary>
        /// Loads a demand tariff through a TariffService that has translated country names,
        /// registers it with Save, and maps its edit view model onto a DemandTariffModel.
        /// </summary>
        private DemandTariffModel GetDemandTariffById(Guid dbId)
        {
            var service = new TariffService(dbContext);
            service.TranslatedCountries = new CountriesPresenter().GetTranslatedCountries()
                .ToDictionary(n => n.ID, n => n.Name);

            var dbItemSelectionService = (IDbItemSelctionService)service;
            // Set before both lookups below, so they run with the service in demand-tariff mode.
            service.IsDemandTarif = true;

            var model = service.GetTariffById(dbId);
            // The tariff is handed to Save before the project is saved at the end of the loop
            // pass.
            Save.AddDbTariffToSaveXmlList(dbId, model, dbContext);

            var viewModel = dbItemSelectionService.GetViewModelById(dbId) as DbDemandTarifEditViewModel;

            // AutoMapper's static configuration maps properties by matching names; it is
            // configured again on every call.
            Mapper.CreateMap<DbDemandTarifEditViewModel, DemandTariffModel>();

            return Mapper.Map<DbDemandTarifEditViewModel, DemandTariffModel>(viewModel);
        }

        /// <summary>
        /// Same steps as the demand helper, but the service is not set to demand mode and the
        /// result is a ProductionTariffModel.
        /// </summary>
        private ProductionTariffModel GetProductionTariffById(Guid dbId)
        {
            var service = new TariffService(dbContext);
            service.TranslatedCountries = new CountriesPresenter().GetTranslatedCountries()
                .ToDictionary(n => n.ID, n => n.Name);

            var dbItemSelectionService = (IDbItemSelctionService)service;

            var model = service.GetTariffById(dbId);
            Save.AddDbTariffToSaveXmlList(dbId, model, dbContext);

            var viewModel = dbItemSelectionService.GetViewModelById(dbId) as ProductionTariffViewModel;

            Mapper.CreateMap<ProductionTariffViewModel, ProductionTariffModel>();

            return Mapper.Map<ProductionTariffViewModel, ProductionTariffModel>(viewModel);
        }
    }
}
