/*
 * Loads a saved project archive into the shared model singleton and, separately, converts an
 * external project archive so it can run through that same load. LoadProject unzips the archive to
 * fixed configuration paths and reads the product data first, either from a separate database file
 * or from sections embedded in the project XML. It then calls LoadModel, which fills project data,
 * weather, module areas, inverters, grid and cables, consumption, battery and report settings in
 * that order, and then loads the optional economy, tariff and off-grid parts. Product entities
 * read along the way go into the static Xml* lists, which later loaders search by ID before they
 * query the database. Companies, products and tariffs queued from the newer file format wait in
 * static lists until SynchroniseDb writes them and empties them.
 */
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Serialization;
using System;
using System.ComponentModel.Composition;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using XmlHelper = QuareTix.Common.XmlHelper;

namespace QuareTix.PV.Main.Serialization
{
    using System;
    using System.Globalization;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using System.Runtime.Serialization;
    using System.Xml;
    using System.Xml.Linq;
    using QuareTix.PV.DB;
    using QuareTix.PV.Contracts;
    using Contracts.Model;
    using Calculation;
    using Common;
    using Main.Battery;
    using Main.Cable;
    using Main.Cluster;
    using Main.DB;
    using Main.EconomyPVSOL;
    using Main.Inverter;
    using Main.Meteo;
    using Main.Netz;
    using Main.Presentation;
    using Main.Project;
    using Main.PvField;
    using IoC;
    using XmlHelper = QuareTix.Common.XmlHelper;
    using Version20 = QuareTix.PV.DB.Version20;

    /// <summary>
    /// Holds only static members, so the queues, product caches and flags below are shared by every
    /// load in the process and keep their contents between loads unless some caller clears them.
    /// </summary>
    public class Load
    {
        /// <summary>
        /// Presentation list in use for synchronisation with the database
        /// </summary>
        public static List<Company> CompaniesToSynchronise = new List<Company>();

        /// <summary>
        /// Presentation list in use for synchronisation with the database
        /// </summary>
        public static List<Product> ProductsToSynchronise = new List<Product>();

        /// <summary>
        /// Toggles synchronisation of the database for easier debugging
        /// </summary>
        public static bool Synchronise = true;

        /// <summary>
        /// Set to true by LoadWrObj when an inverter ID cannot be resolved or the tracker
        /// references do not match the inverter; ImportPvsolProject clears it before loading and
        /// reads it afterwards to decide whether to empty the plant.
        /// </summary>
        public static bool InverterNotInDB = false;

        /// <summary>
        /// Presentation list in use for synchronisation with the database
        /// </summary>
        public static List<Tariff> TariffToSynchronize = new List<Tariff>();

        /// <summary>
        /// When true, SynchroniseDb gives the synchroniser a dialog-based confirmation handler;
        /// when false, it runs without attaching one.
        /// </summary>
        public static bool WithMessageBox = true;

        /// <summary>
        /// Battery entities read from the current project's product data; LoadBatterieSystem
        /// resolves the battery type only from this list, by GUID.
        /// </summary>
        public static List<Products_PVBattery> XmlBatteries = new List<Products_PVBattery>();

        /// <summary>
        /// Generator entities collected during product import, in the same way as the other product
        /// caches.
        /// </summary>
        public static List<Products_Generator> XmlGenerators = new List<Products_Generator>();

        /// <summary>
        /// Inverter cache searched first by LoadWrObj; the database and then a default inverter are
        /// only used when an ID is missing here, and whatever is found is appended so repeated IDs
        /// hit the cache.
        /// </summary>
        public static List<Products_PVInvGridConn> XmlInverters = new List<Products_PVInvGridConn>();

        /// <summary>
        /// Off-grid inverter entities filled by both product import paths.
        /// </summary>
        public static List<Products_PVInvBidirectional> XmlOffGridInverters = new List<Products_PVInvBidirectional>();

        /// <summary>
        /// Module cache searched first by LoadPvModulData; modules fetched from the database or
        /// substituted by the default are appended here.
        /// </summary>
        public static List<Products_PVModule> XmlPvModules = new List<Products_PVModule>();

        /// <summary>
        /// Tariffs parsed from the newer project format; each one is also queued separately in
        /// TariffToSynchronize.
        /// </summary>
        public static List<Tariff> XmlTariffs = new List<Tariff>();

        /// <summary>
        /// Removes the temporary roof file, the extracted database archive and every roof file once
        /// loading is done. A single try block covers all of the deletes, so the first exception
        /// stops the remaining deletes and is then ignored.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void CleanUp()
        {
            try
            {
                if (File.Exists(ProgramConfiguration.ConfigInfo.RoofPath))
                    File.Delete(ProgramConfiguration.ConfigInfo.RoofPath);

                if (File.Exists(ProgramConfiguration.ConfigInfo.DbZipPath))
                    File.Delete(ProgramConfiguration.ConfigInfo.DbZipPath);

                // File.Delete does not throw for a file that does not exist, so only locked or
                // inaccessible files can cut the loop short.
                foreach (var a in ProgramConfiguration.ConfigInfo.RoofFileNames())
                {
                    File.Delete(a);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Returns false and leaves the model untouched when the default-values file is absent.
        /// Otherwise it loads that file like any saved project and then renumbers the module areas,
        /// so a new project starts from the template's contents.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool LoadNewProjectTemplate()
        {
            if (!File.Exists(ProgramConfiguration.ConfigInfo.ProjectDefaultValuesPath))
                return false;

            LoadProject(ProgramConfiguration.ConfigInfo.ProjectDefaultValuesPath);

            RenamePvFieldsConsistently();

            return true;
        }

        /// <summary>
        /// Runs the whole load in a fixed order: unzip, product data, model, optional economy,
        /// tariff and off-grid parts, consumption, simulation results, legacy file move, cleanup
        /// and then an optional database sync. Every reader works on files at paths taken from the
        /// configuration, so nothing may delete them before CleanUp runs.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadProject(string fileName)
        {
            StartPageViewModel.GetInstance().CollapseStartExpander();

            // Extracts the archive to the configured paths. The checks and readers below depend on
            // that layout, for example the existence test on DbZipPath.
            LoadFile.Unzip(fileName);

            bool isOldDB;
            PVData xml;
            // A separate database file means products are read before the project XML. Without it,
            // the products are embedded in the project XML, so the XML has to be parsed first and
            // then handed to the legacy extractor.
            if (File.Exists(ProgramConfiguration.ConfigInfo.DbZipPath))
            {
                // ExtractV20DBFile returns true for the older database format, whose products go
                // straight into the database. In that case the queue-based synchronisation at the
                // end is skipped.
                isOldDB = ExtractV20DBFile(ProgramConfiguration.ConfigInfo.DbZipPath);
                xml = LoadProjectFile(ProgramConfiguration.ConfigInfo.ProjectPath);
            }
            else
            {
                xml = LoadProjectFile(ProgramConfiguration.ConfigInfo.ProjectPath);
                // ExtractLegacyDBFile also rewrites inverter IDs inside xml, and LoadModel
                // receives this same object, so the rewritten IDs are the ones LoadWrObj looks up.
                ExtractLegacyDBFile(xml);
                isOldDB = true;
            }

            // The version number returned here selects the old-format handling in the economy,
            // tariff, off-grid and file-move steps below.
            int version = LoadModel(xml);

            if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
            {
                //Load demandtariff when it is available.
                LoadDemandTariff(ProgramConfiguration.ConfigInfo.TariffPath, version);

                // The economy file is read only when the other economy archive path does not
                // exist; LoadProject discards the file name that LoadEconomy returns.
                if (!File.Exists(ProgramConfiguration.ConfigInfo.EconomyNaZipPath))
                {
                    LoadEconomy(ProgramConfiguration.ConfigInfo.EconomyZipPath, version);
                }
            }

            if (ModelClass.Instance.SystemData.OffGrid)
            {
                LoadOffGrid(ProgramConfiguration.ConfigInfo.OffGridXmlPath, version);
            }

            // The field is passed by ref so that the loader can replace the consumption object
            // held by the model.
            new LoadDelphiVerbrauch().LoadDelphiVerbrauchXml(ref ModelClass.Instance.VerbrauchData);
            ModelClass.Instance.Result.SimulationResults = new SimResXML().LoadResults(ProgramConfiguration.ConfigInfo.SimResultsXmlPath);

            // Needs at least one module area, because the files go into the subfolder of the first
            // area's ID.
            if (version < 4)
                //Take Files from Old Location to new Location and rename them.
                PvField.PhotoPlan.MoveFilesToSubDir(ModelClass.Instance.PVModule.Modulfelder[0].ModulfeldId);

            // Cleanup has to come after every reader above, because they all open files that
            // CleanUp deletes.
            CleanUp();

            // Only the newer format fills the synchronisation queues, so the sync is skipped for
            // old databases and when the Synchronise switch is off.
            if (Synchronise && !isOldDB)
            {
                SynchroniseDb();
            }
        }

        /// <summary>
        /// Writes the queued companies, products and tariffs through one synchroniser and returns
        /// true if any of the three Add calls reported a change. Each queue is cleared right after
        /// its Add call, whatever the result, so entries are not submitted again on the next load.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool SynchroniseDb()
        {
            bool changed = false;
            using (var synchroniser = new DBEntitySynchroniser())
            {
                // This handler reports a change and shows an OK-only message for every event;
                // without it, UpdateConfirmation is left at the synchroniser's own value.
                if (WithMessageBox)
                    synchroniser.UpdateConfirmation = MessageBoxShower();

                // A fresh context is resolved for each sync; the using block disposes the
                // synchroniser when the method ends.
                synchroniser.context = IoCFactory.Resolve<PvDbContext>();

                if (synchroniser.AddCompaniesToContext(CompaniesToSynchronise))
                    changed = true;
                CompaniesToSynchronise.Clear();

                if (synchroniser.AddProductsToContext(ProductsToSynchronise))
                    changed = true;
                ProductsToSynchronise.Clear();

                if (synchroniser.AddTariffsToContext(TariffToSynchronize))
                    changed = true;
                TariffToSynchronize.Clear();
            }
            return changed;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="pvsolZipfileName"></param>
        /// <returns>
        /// return = 0 -> PvsolProject wurde nicht gefunden
        /// return = 1 -> alles gut
        /// return = -1 -> Import abgebrochen, weil Datenbankfehler.
        /// return = -2 -> Import abgebrochen, da das Projekt mehrere Teilgeneratoren am MPP hat oder Wechselrichter nicht in der Datenbank sind.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int ImportPvsolProject(string pvsolZipfileName)
        {
            // The source is copied into the temp folder under its own name, with trailing blanks
            // trimmed and ".zip" appended; for example "Plant A .prj" becomes "Plant A.zip" in the
            // temp path.
            string pvsolProject = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(pvsolZipfileName).TrimEnd() + ".zip");

            // "0" names the work folder under the temp path and prefixes the repacked archive,
            // which gives "0ZipContent.zip".
            const string roofGuid = "0";
            var zipper = new Zipper();

            string folderPath = Path.Combine(Path.GetTempPath(), roofGuid);
            string pvsolTempFolder = Path.Combine(ProgramConfiguration.ConfigInfo.ConfigDir, "PvsolImport");

            Directory.CreateDirectory(folderPath);

            File.Copy(pvsolZipfileName, pvsolProject, true);

            zipper.UnzipFiles(pvsolTempFolder, folderPath);

            // The project is unpacked into a subfolder named after the copy without its extension,
            // for example <temp>\0\Plant A.
            string xmlPath = Path.Combine(folderPath, Path.GetFileName(Path.GetFileNameWithoutExtension(pvsolProject)));

            Directory.CreateDirectory(xmlPath);
            zipper.UnzipFiles(pvsolProject, xmlPath);

            // The native converter reads the unpacked project from xmlPath and writes its output
            // into folderPath; the third argument is true only when the program ID contains
            // "FULL". If the conversion reports failure, the method returns 0 at once.
            if (Calculation.PvsolDllWrapper.ImportFromPvsolPro(new StringBuilder(xmlPath), new StringBuilder(folderPath), ProgramConfiguration.ProgramInfo.ProgrammId.Contains("FULL")))
            {
                int result = 1;
                // The 3D files are gathered in one Visual3D subfolder so they can be packed as a
                // directory; CopyVisualFiles skips any file the conversion did not produce.
                string tempFolder = Path.Combine(folderPath, "Visual3D");
                Directory.CreateDirectory(tempFolder);

                CopyVisualFiles(Path.Combine(xmlPath, Path.GetFileName(ProgramConfiguration.ConfigInfo.Visu3DModul_VerschaltungPath)), tempFolder);
                CopyVisualFiles(Path.Combine(xmlPath, Path.GetFileName(ProgramConfiguration.ConfigInfo.Visu3DMoSysPath)), tempFolder);
                CopyVisualFiles(Path.Combine(xmlPath, Path.GetFileName(ProgramConfiguration.ConfigInfo.Visu3DProjDatenPath)), tempFolder);
                CopyVisualFiles(Path.Combine(xmlPath, Path.GetFileName(ProgramConfiguration.ConfigInfo.Visu3DKabelPath)), tempFolder);
                CopyVisualFiles(Path.Combine(xmlPath, Path.GetFileName(ProgramConfiguration.ConfigInfo.Visu3DGeometrischeDatenPath)), tempFolder);

                //Synchronise 3DModules
                string visu = Path.Combine(xmlPath, Path.GetFileName(ProgramConfiguration.ConfigInfo.Visu3DModulList));
                // When the converted output includes a module list, its modules are synchronised
                // into the database before anything else is loaded; a failed sync returns -1
                // immediately, before the temp folders are removed.
                if (File.Exists(visu))
                {
                    var synchroniser = new Version20.RecordToDbSynchronizer(visu);

                    if (!synchroniser.SynchronizDb())
                    {
                        result = -1;
                        return result;
                    }
                }

                // The unpacked source folder is deleted once its 3D files have been copied out.
                Directory.Delete(xmlPath, true);

                zipper = new Zipper();
                var directories = new List<string>();
                string photoplanDir = Path.Combine(folderPath, ModelClass.Instance.PhotoplanSubDir);

                // Only folders that exist are added, so the archive holds whatever the conversion
                // actually produced.
                if (Directory.Exists(tempFolder))
                    directories.Add(tempFolder);

                if (Directory.Exists(photoplanDir))
                    directories.Add(Path.Combine(folderPath, "Photoplan"));

                string zipPath = roofGuid + @"ZipContent.zip";
                // The repacked archive goes into the parent of TempDir; for example, a TempDir of
                // ...\Cfg\Temp gives ...\Cfg\0ZipContent.zip.
                string pvsolToImport = Path.Combine(Directory.GetParent(ProgramConfiguration.ConfigInfo.TempDir).FullName, zipPath);

                // Only the top-level files of the work folder are packed, together with the
                // directories collected above.
                zipper.ZipFiles(Directory.GetFiles(folderPath).ToList(), directories, pvsolToImport);
                ModelClass.Instance.FileName = (Path.GetFileName(pvsolProject));

                // The repacked archive is unzipped once here only to check the connection section.
                // A null Verschaltung gives -2, and the project is then not loaded.
                LoadFile.Unzip(pvsolToImport);
                PVData pvData = LoadProjectFile(ProgramConfiguration.ConfigInfo.ProjectPath);
                if (pvData.Wechselrichter.Verschaltung == null)
                {
                    MessageBox.Show(Properties.Resources.RS_ImportMehrereTeilgeneratorenAmMPP);
                    result = -2;
                }
                else
                {
                    // Cleared before the load so that only LoadWrObj calls made during this import
                    // can set it.
                    InverterNotInDB = false;

                    // The template is loaded first and the imported archive is loaded on top of it
                    // through the normal LoadProject path.
                    LoadNewProjectTemplate();
                    LoadProject(pvsolToImport);
                }

                // When an inverter had to be replaced and the project uses 3D, the plant is
                // emptied: module areas and connections are cleared and the 3D wiring and cable
                // files are deleted, so the 3D view starts without the stale layout.
                if (InverterNotInDB && ModelClass.Instance.SystemData.Has3D)
                {
                    ModelClass.Instance.Visual3DModel.LeereAnlage = true;
                    ModelClass.Instance.PVModule.Modulfelder.Clear();
                    ModelClass.Instance.InverterData.Verschaltungen.Clear();
                    ModelClass.Instance.InverterData.HasImportedAndChangedInverters = true;
                    File.Delete(ProgramConfiguration.ConfigInfo.Visu3DModul_VerschaltungPath);
                    File.Delete(ProgramConfiguration.ConfigInfo.Visu3DKabelPath);
                    result = -2;
                }
                // Errors while deleting the temporary folder and copies are ignored, and the
                // result computed above is returned either way.
                try
                {
                    Directory.Delete(folderPath, true);

                    File.Delete(pvsolProject);

                    string photoPlan = ModelClass.Instance.FileName;
                    File.Delete(photoPlan);
                }
                catch (Exception)
                {
                }
                return result;
            }
            return 0;
        }

        /// <summary>
        /// Copies a file into tempFolder under the same name, overwriting an existing copy; a
        /// missing source file does nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void CopyVisualFiles(string path_V3DFile, string tempFolder)
        {
            if (File.Exists(path_V3DFile))
                File.Copy(path_V3DFile, Path.Combine(tempFolder, Path.GetFileName(path_V3DFile)), true);
        }

        /// <summary>
        /// Fills the AC grid model and returns true when the caller should not load the individual
        /// cables, which is when the plant has no cables or when losses are entered as one total.
        /// If there is no AC grid section, the values are taken from the cable section instead.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool LoadAcNetz(PVData xml, ACNetzModel model)
        {
            PVDataACNetz a = xml.ACNetz;
            if (a == null)
            {
                return LoadACNetzFromCable(xml, model);
            }
            LoadWerteType(model.NetzSpannung, a.NetzSpannung);
            // The phase count is optional; when it is absent, the model keeps its previous value.
            if (a.PhasenAnzahl != null)
                LoadWerteType(model.AnzahlPhasen, a.PhasenAnzahl);
            LoadWerteType(model.Verschiebefaktor, a.CosPhi);

            model.IstProzentualeAbregelung = a.IstProzentualeAbregelung;
            LoadWerteType(model.ProzentualeAbregelung, a.ProzentualeAbregelung);
            model.IsGesamtverlust = a.IsGesamtverlust;
            LoadWerteType(model.Gesamtverlust, a.Gesamtverlust);

            LoadWerteType(model.CO2kWh, a.CO2kWh);
            return !ModelClass.Instance.SystemData.HasCable || model.IsGesamtverlust;
        }

        /// <summary>
        /// Fallback for files that keep grid values in the cable section and the inverter limits.
        /// It returns true, meaning the cables are skipped, when either of those sections is
        /// missing.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool LoadACNetzFromCable(PVData a, ACNetzModel b)
        {
            PVDataKabel c = a.Kabel;
            if (c == null)
            {
                return true;
            }
            LoadWerteType(b.NetzSpannung, c.NetzSpannung);
            if (c.PhasenAnzahl != null)
                LoadWerteType(b.AnzahlPhasen, c.PhasenAnzahl);

            b.IsGesamtverlust = c.IsGesamtverlust;
            LoadWerteType(b.Gesamtverlust, c.Gesamtverlust);

            PVDataWechselrichterVerschaltungsgrenzen d = a.Wechselrichter.Verschaltungsgrenzen;
            if (d == null)
            {
                return true;
            }
            LoadWerteType(b.Verschiebefaktor, d.CosPhi);

            b.IstProzentualeAbregelung = d.IstProzentualeAbregelung;
            if (d.ProzentualeAbregelung != null)
            {
                // Curtailment values above 1 are treated as percentages and turned into fractions,
                // so "96.3" becomes 0.963 while 0.963 stays as it is. The converted value is also
                // written back into the XML object.
                if (d.ProzentualeAbregelung.Value.ToDouble() > 1) //Old File saved in 0.963 format ...
                    d.ProzentualeAbregelung.Value = (d.ProzentualeAbregelung.Value.ToDouble() / 100).ToInvString();
                LoadWerteType(b.ProzentualeAbregelung, d.ProzentualeAbregelung);
            }

            return !ModelClass.Instance.SystemData.HasCable || b.IsGesamtverlust;
        }

        /// <summary>
        /// Copies the inverter limit values field by field. Which LoadWerteType overload runs
        /// depends on each target's value type, and only the double overload accepts a missing XML
        /// element.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadGrenzen(PVDataWechselrichterVerschaltungsgrenzen grenzenXml, VerschaltungsGrenzen grenzenEntity, ACNetzModel acNetz)
        {
            LoadWerteType(grenzenEntity.AbsMaxIwr, grenzenXml.AbsMax_I_WR);
            LoadWerteType(grenzenEntity.AbsMaxDimFaktor, grenzenXml.AbsMaxDimFaktor);
            LoadWerteType(grenzenEntity.AbsMaxMppUFaktor, grenzenXml.AbsMaxMPP_U_Faktor);
            LoadWerteType(grenzenEntity.AbsMinDimFaktor, grenzenXml.AbsMinDimFaktor);
            LoadWerteType(grenzenEntity.AbsMinMppUFaktor, grenzenXml.AbsMinMPP_U_Faktor);
            LoadWerteType(grenzenEntity.GLeerU, grenzenXml.GLeerU);
            LoadWerteType(grenzenEntity.GMaxMppU, grenzenXml.GMaxMPP_U);
            LoadWerteType(grenzenEntity.GMinMppU, grenzenXml.GMinMPP_U);
            grenzenEntity.IstDimFaktorBerechnen = grenzenXml.IstDimFaktorBerechnen;
            grenzenEntity.IstSchieflast = grenzenXml.IstSchieflast;
            LoadWerteType(grenzenEntity.RelMaxIwr, grenzenXml.RelMax_I_WR);
            LoadWerteType(grenzenEntity.RelMaxDimFaktor, grenzenXml.RelMaxDimFaktor);
            LoadWerteType(grenzenEntity.RelMaxMppUFaktor, grenzenXml.RelMaxMPP_U_Faktor);
            LoadWerteType(grenzenEntity.RelMinDimFaktor, grenzenXml.RelMinDimFaktor);
            LoadWerteType(grenzenEntity.RelMinMppUFaktor, grenzenXml.RelMinMPP_U_Faktor);
            LoadWerteType(grenzenEntity.Schieflast, grenzenXml.Schieflast);
            LoadWerteType(grenzenEntity.TleerU, grenzenXml.TLeerU);
            LoadWerteType(grenzenEntity.TmaxMppU, grenzenXml.TMaxMPP_U);
            LoadWerteType(grenzenEntity.TminMppU, grenzenXml.TMinMPP_U);
            grenzenEntity.IstMaxSystemSpannung = grenzenXml.IstMaxSystemSpannung;
            LoadWerteType(grenzenEntity.MaxSystemSpannung, grenzenXml.MaxSystemSpannung);
            grenzenEntity.NecTemperatures = grenzenXml.NEC_Temperatures;
        }

        /// <summary>
        /// Loads the project XML into the model and returns its version number. Program details are
        /// read first because the SystemData flags they set decide which of the later sections are
        /// loaded.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int LoadModel(PVData xml)
        {
            AdaptProgrammDetailsToOldCode(xml);

            string meteoFile;
            // Files with the V1 project section take the weather file from that section when the
            // version is 3 or lower or there is no Meteo section; otherwise they take it from the
            // Meteo section. Older files take it from Projektdaten.
            if (xml.ProjektdatenV1 != null)
            {
                if (xml.Versionsnummer.ToInt() <= 3 || xml.Meteo == null)
                    meteoFile = xml.ProjektdatenV1.MeteoFile.Value;
                else
                    meteoFile = xml.Meteo.MeteoFile.Value;
                LoadProjectDataV1(xml.ProjektdatenV1);
            }
            else
            {
                meteoFile = xml.Projektdaten.MeteoFile.Value;
                LoadProjectData(xml.Projektdaten);
            }

            // If the stored weather path no longer exists, the same file name inside TempDir is
            // used instead; for example, D:\old\site.wbv becomes TempDir\site.wbv.
            string meteoFileClean = File.Exists(meteoFile) ? meteoFile : Path.Combine(ProgramConfiguration.ConfigInfo.TempDir, Path.GetFileName(meteoFile));

            LoadMeteoData(ModelClass.Instance.Meteo, meteoFileClean);
            LoadMeteoSimulationsparameter(ModelClass.Instance.Meteo, xml);

            if (ModelClass.Instance.SystemData.HasPv)
            {
                LoadModulfelder(xml.PVModule);
                LoadWechselrichter(xml.Wechselrichter);
            }

            if (ModelClass.Instance.SystemData.Has3D)
            {
                Load3DSpezifData(ModelClass.Instance.Visual3DModel);
            }

            // Grid and cable data are loaded whatever the system flags are.
            LoadAnlagenNetz(xml);

            if (ModelClass.Instance.SystemData.HasConsumption)
            {
                LoadVerbrauch(xml.Verbrauch);
            }

            // A fresh battery model replaces the previous one on every load, so a project without
            // a battery does not keep the battery of the project loaded before it.
            ModelClass.Instance.BatterySystem = new BatterySystemModel();
            if (ModelClass.Instance.SystemData.HasBatterySytem)
                LoadBatterieSystem(xml.Batteriesystem);

            LoadReportConfig(xml.Ergebnisse, ModelClass.Instance.Result.ReportConfig);

            // Cleared after everything is loaded, so the inverter-change marker starts out false
            // for the project just opened.
            ModelClass.Instance.InverterData.HasImportedAndChangedInverters = false;

            return xml.Versionsnummer.ToInt();
        }

        /// <summary>
        /// A missing battery section leaves the fresh model created by LoadModel in place.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadBatterieSystem(PVDataBatteriesystem battXML)
        {
            if (battXML == null)
                return;

            var battModel = ModelClass.Instance.BatterySystem;

            battModel.CompanyName.Value = battXML.Company.Value;
            battModel.SystemName.Value = battXML.SystemName.Value;
            battModel.NominalPower.Value = battXML.NominalPower.Value.ToFloat();

            battModel.MaxCharge.Value = battXML.MaxCharge.Value.ToFloat();
            battModel.MaxDischarge.Value = battXML.MaxDischarge.Value.ToFloat();
            battModel.NumberOfBatteriesParallel.Value = battXML.NumberOfBatteriesParrallel.Value.ToInt();
            battModel.BatteryVoltage.Value = battXML.BatteryVoltage.Value.ToFloat();

            battModel.MaxSoc.Value = battXML.MaxSoc.Value.ToFloat();
            battModel.MinSoc.Value = battXML.MinSoc.Value.ToFloat();

            LoadEfficencyPoints(battXML, battModel);

            LoadLadestrategieBatterie(battXML, battModel);

            // The battery type is resolved only from XmlBatteries and not from the database; a
            // stored ID that is not valid GUID text makes the Guid constructor throw.
            if (XmlBatteries.Any(b => b.ID == new Guid(battXML.BatteryDBId)))
                battModel.BatteryType = new BatterieService().DbObjectToCalcObject(XmlBatteries.First(b => b.ID == new Guid(battXML.BatteryDBId)));

            // With an empty company name there is no company lookup, and CompanyId keeps whatever
            // value the model already has.
            if (battModel.CompanyName.Value.Equals(""))
            {
                return;
            }
            var comService = new CompanyService();

            Company comp = comService.GetCompanyForName(battModel.CompanyName.Value);

            // An unknown company name creates a new company, so the model always ends up with an
            // ID when a name is given.
            if (comp == null)
            {
                comp = comService.NewCompany(battModel.CompanyName.Value);
            }

            battModel.CompanyId = comp.ID;
        }

        /// <summary>
        /// Rebuilds the efficiency curve as a map from load to efficiency, sorted by load whatever
        /// the order in the XML. Both values are rounded to 4 places. Because SortedDictionary.Add
        /// throws on a duplicate key, two points that round to the same load, such as 0.50001 and
        /// 0.50004, make the load fail.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadEfficencyPoints(PVDataBatteriesystem battXML, BatterySystemModel battModel)
        {
            if (battXML == null)
                return;
            battModel.EfficiencyPoints = new SortedDictionary<double, double>();
            for (int i = 0; i < battXML.EffivencyPoints.Length; i++)
            {
                battModel.EfficiencyPoints.Add(Math.Round(battXML.EffivencyPoints[i].Auslastung.ToFloat(), 4), Math.Round(battXML.EffivencyPoints[i].Wirkungsgrad.ToFloat(), 4));
            }
        }

        /// <summary>
        /// Copies the charging strategy values. If either the model or the XML has no SocMin, the
        /// method returns and the passed model keeps its existing values, which is the case for
        /// files without a charging strategy.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadLadestrategieBatterie(PVDataBatteriesystem battXML, BatterySystemModel battModel)
        {
            if (battXML == null)
                return;
            if (battModel.SocMin == null || battXML.SocMin == null)
            {
                battModel = new BatterySystemModel();
                return;
            }

            battModel.SocMin.Value = battXML.SocMin.Value.ToDouble();
            battModel.SocBoostStart.Value = battXML.SocBoostStart.Value.ToDouble();
            battModel.SocBoostEnd.Value = battXML.SocBoostEnd.Value.ToDouble();
            battModel.SocFloatStart.Value = battXML.SocFloatStart.Value.ToDouble();
            battModel.SocFullEnd.Value = battXML.SocFullEnd.Value.ToDouble();
            battModel.SocEqualEnd.Value = battXML.SocEqualEnd.Value.ToDouble();

            battModel.BoostDuration.Value = battXML.DauerBoost.Value.ToDouble();
            battModel.DurationFull.Value = battXML.DauerFull.Value.ToDouble();
            battModel.DurationEqualisation.Value = battXML.DauerEqual.Value.ToDouble();

            battModel.CycleFull.Value = battXML.ZyklusFull.Value.ToDouble();
            battModel.CycleEqualisation.Value = battXML.ZyklusEqual.Value.ToDouble();
        }

        /// <summary>
        /// Only the spectral-mismatch loss is read; without a Meteo section, the model keeps its
        /// current value.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadMeteoSimulationsparameter(MeteoModel model, PVData xml)
        {
            if (xml.Meteo != null)
            {
                model.VerlusteDurchSpektrumsAbweichung.Value = xml.Meteo.VerlusteDurchSpektrumsAbweichung.Value.ToDouble();
            }
        }
        
        /// <summary>
        /// Runs three conversions on the shared 3D data in a fixed order: geometry into the 3D
        /// model, completion of the shading simulation data, and then the cable model.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void Load3DSpezifData(QuareTix.PV.Main.Visual3D.Visual3DModel vis3dModel)
        {
            var visualXmlReader = new Visual3DXmlReader();
            visualXmlReader.Convert3DDataTo3DModel();
            visualXmlReader.CompleteShadingSimDataAfterLoad();
            visualXmlReader.Convert3DDataToCableModel();
        }

        /// <summary>
        /// Fills one module area from its XML entry: identity, input mode, optional targets, losses
        /// and shading, counts and orientation, and finally the module product itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadPvModulData(PVDataModulfelder modulXml, ModuleArea modulEntity)
        {
            modulEntity.ModulflaechenName = modulXml.Modulname;
            modulEntity.ModulfeldId = new Guid(modulXml.ModulfeldID);
            LoadWerteType(modulEntity.EinbausituationDirekteEingabe, modulXml.Einbausituation);
            // The stored integer is cast straight to the enum, so the file's numbering has to
            // match the enum's values.
            modulEntity.IdxEingabeDirektGrafisch = (ModuleArea.Generatorauslegung)modulXml.Generatorauslegung;
            if (modulXml.SolareDeckungsrate != null)
                LoadWerteType(modulEntity.RatioPVToConsumption, modulXml.SolareDeckungsrate);

            if (modulXml.GewuenschteGeneratorleistung != null)
                LoadWerteType(modulEntity.GewuenschteGeneratorleistung, modulXml.GewuenschteGeneratorleistung);

            // Old files store shading as a single percentage; newer ones store a shading object
            // with optional horizon points, which replaces the horizon map completely.
            if (modulXml.Verluste != null)
            {
                if (modulXml.Verluste.Verschattung != null)
                    //Old File
                    LoadWerteType(modulEntity.Verschattung.ProzentualeVerschattung, modulXml.Verluste.Verschattung);
                else if (modulXml.Verluste.VerschattungsObjekt != null)
                {
                    var shZone = modulXml.Verluste.VerschattungsObjekt;

                    modulEntity.Verschattung.IsHorizontVerschattung = shZone.IsHorizon;
                    modulEntity.Verschattung.HorizonPoints = new Dictionary<int, int>();
                    if (shZone.HorizontPunkte != null)
                    {
                        foreach (var point in shZone.HorizontPunkte)
                        {
                            // Dictionary.Add throws when two horizon points share the same
                            // azimuth.
                            modulEntity.Verschattung.HorizonPoints.Add(point.Ausrichtung, point.Hoehenwinkel);
                        }
                    }
                    LoadWerteType(modulEntity.Verschattung.ProzentualeVerschattung, shZone.ProzentualeVerschattung);
                }
                LoadPVModulVerluste(modulEntity.Simulationsparameter, modulXml.Verluste);
                modulEntity.IdxModuldegradation = (ModuleArea.Moduldegradation)modulXml.Verluste.ModuldegradationsArt;
                LoadWerteType(modulEntity.Jahr1, modulXml.Verluste.Jahr1);
                LoadWerteType(modulEntity.Jahr2, modulXml.Verluste.Jahr2);
                LoadWerteType(modulEntity.Verlust1, modulXml.Verluste.Verlust1);
                LoadWerteType(modulEntity.Verlust2, modulXml.Verluste.Verlust2);
            }

            modulEntity.IsWarning = modulXml.IsWarning;

            LoadWerteType(modulEntity.ModulanzahlDirekteEingabe, modulXml.Modulanzahl);
            LoadWerteType(modulEntity.ModulausrichtungDirekteEingabe, modulXml.Modulausrichtung);
            modulEntity.ModulneigungDirekteEingabe.Value = modulXml.Modulneigung.Value.ToInt();
            
            // The module is looked up in the cache, then in the database by ID, and then the
            // default module is taken. NeedToAdd becomes true only when the default had to be
            // substituted.
            var mod = XmlPvModules.FirstOrDefault(p => p.ID == new Guid(modulXml.ModulID));
            var NeedToAdd = false;

            if (mod == null)
            {
                using (var db = IoCFactory.Resolve<PvDbContext>())
                {
                    mod = db.Products
                        .OfType<Products_PVModule>()
                        .Include(p => p.PV_CellType)
                        .Include(p => p.Company)
                        .FirstOrDefault(p => p.ID == new Guid(modulXml.ModulID));
                    if (mod == null)
                    {
                        NeedToAdd = true;
                        mod = db.Products
                            .OfType<Products_PVModule>()
                            .Include(p => p.PV_CellType)
                            .Include(p => p.Company)
                            .FirstOrDefault(p => p.ID == DBQuareTixDefaults.PvModule);
                    }
                    // Whatever was found is cached, so later areas with the same ID skip the
                    // database, and it is registered for writing into the saved project.
                    XmlPvModules.Add(mod);
                    Save.AddDbEntryToSaveXmlList(mod.ID, mod, db);
                }
            }
            modulEntity.Modul = mod;

            modulEntity.HasImportedAndChangedModule = NeedToAdd;
        }

        /// <summary>
        /// Copies albedo and soiling, both as yearly values and as 12 monthly values. Each monthly
        /// array is always 12 long: an XML list with more than 12 entries throws
        /// IndexOutOfRangeException, and one with 3 entries leaves months 4 to 12 at zero. Albedo
        /// is rounded to 2 places and soiling to 3.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadPVModulVerluste(VerlustePVModul verluste, PVDataModulfelderVerluste modulXml)
        {
            if (modulXml == null) return;

            if (modulXml.VerlusteSimulation == null) return;

            verluste.HatAlbedoMonatswerte = modulXml.VerlusteSimulation.HatAlbedoMonatswerte;
            LoadWerteType(verluste.AlbedoJahreswert, modulXml.VerlusteSimulation.AlbedoJahreswert);
            verluste.AlbedoMonatswerte = new double[12];
            int i = 0;
            foreach (var albedoXml in modulXml.VerlusteSimulation.AlbedoMonatswerte)
            {
                verluste.AlbedoMonatswerte[i] = Math.Round(albedoXml.Albedo.ToFloat(), 2);
                i++;
            }

            verluste.HatVerschmutzungsMonatswerte = modulXml.VerlusteSimulation.HatVerschmutzungsMonatswerte;
            LoadWerteType(verluste.VerschmutzungJahreswert, modulXml.VerlusteSimulation.VerschmutzungJahreswert);
            verluste.VerschmutzungMonatswerte = new double[12];
            i = 0;
            foreach (var verschmutzungXml in modulXml.VerlusteSimulation.VerschmutzungMonatswerte)
            {
                verluste.VerschmutzungMonatswerte[i] = Math.Round(verschmutzungXml.Verschmutzung.ToFloat(), 3);
                i++;
            }

            LoadWerteType(verluste.VerlusteInDioden, modulXml.VerlusteSimulation.VerlusteInDioden);
            LoadWerteType(verluste.MismatchHersteller, modulXml.VerlusteSimulation.MismatchHersteller);
        }

        /// <summary>
        /// Report items are matched by their GUID; IDs the current report does not know are
        /// skipped, and items missing from the file keep their current Checked state. The report is
        /// then marked as available.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadReportConfig(PVDataErgebnisse ergebnisseXml, ReportModel resultEntity)
        {
            for (int i = 0; i < ergebnisseXml.ReportConfigItems.Count(); i++)
            {
                var reportConfigItem = resultEntity.GetItem(new Guid(ergebnisseXml.ReportConfigItems[i].ID));
                if (reportConfigItem == null)
                {
                    // An old report had a new item -> do nothing.
                    continue;
                }
                reportConfigItem.Checked = ergebnisseXml.ReportConfigItems[i].IsChecked;
            }
            ModelClass.Instance.Result.ReportConfig.ReportAvailable = true;
        }

        /// <summary>
        /// Copies the interconnection criteria. The inverter type count goes through LoadWerteType,
        /// so its XML element has to be present.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadVerschaltungskriterien(PVDataWechselrichterVerschaltungskriterien xmlKriterien, VerschaltungsKriterien kriterienEntity)
        {
            LoadWerteType(kriterienEntity.AnzahlWRTypen, xmlKriterien.AnzahlWRTypen);
            kriterienEntity.IsFreeMPP = xmlKriterien.IsFreeMPP;
            kriterienEntity.IsMaxBelegen = xmlKriterien.IsMaxBelegen;
        }

        /// <summary>
        /// Imports the older-format products straight into the database. For each element with a
        /// known tag, it adds the element's company, converts the element, adds the product,
        /// reloads it from the context with its references loaded, serialises it back to XML for
        /// saving and caches it. The serializer and the synchroniser share one context, and changes
        /// are saved once at the end. Tariff elements are not handled here.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ImportV20Products(DBEntitySerializer dbEntitySerializer, XContainer data_3_1)
        {
            using (var dBEntitySynchroniser = new DBEntitySynchroniser())
            {
                using (PvDbContext context = IoCFactory.Resolve<PvDbContext>())
                {
                    dbEntitySerializer.context = context;
                    dBEntitySynchroniser.context = dbEntitySerializer.context;

                    // Modules->
                    foreach (var r in data_3_1.Elements().Where(x => x.Name.LocalName.Equals(dbEntitySerializer.TagPvModule)).Select(a => a))
                    {
                        XElement element = r;
                        AddCompanyFromXMLToContextAndSave(dbEntitySerializer, dBEntitySynchroniser, element);
                        var m = dbEntitySerializer.Products_PVModuleFromXML_3_1(element);
                        AddProductToContextAndSave(m, dBEntitySynchroniser);
                        // The product is read back from the context so that the cached and
                        // serialised entity is the tracked database instance. First throws if the
                        // add did not make it visible.
                        var dbMod = context.Products;
                        m = dbMod.OfType<Products_PVModule>().First(p => p.ID == m.ID);
                        m.PV_CellTypeReference.Load();
                        Save.AddDbXmlToSaveXmlList(m.ID, dbEntitySerializer.Products_PVModuleToXML(m));
                        XmlPvModules.Add(m);
                    }

                    // Inverter->
                    foreach (var r in data_3_1.Elements().Where(x => x.Name.LocalName.Equals(dbEntitySerializer.TagInverter)).Select(a => a))
                    {
                        XElement element = r;
                        AddCompanyFromXMLToContextAndSave(dbEntitySerializer, dBEntitySynchroniser, element);
                        var i = dbEntitySerializer.Products_PVInvGridConnFromXML_3_1(element);
                        AddProductToContextAndSave(i, dBEntitySynchroniser);
                        // Inverters are reloaded through the service rather than directly, so the
                        // cached inverter comes back the way the service builds it.
                        var inverterService = new InverterGridConService() { Context = context };
                        i = inverterService.GetInverterFromId(i.ID);
                        Save.AddDbXmlToSaveXmlList(i.ID, dbEntitySerializer.Products_PVInvGridConnToXML(i));
                        XmlInverters.Add(i);
                    }
                    // Batteries-
                    foreach (var r in data_3_1.Elements().Where(x => x.Name.LocalName.Equals(dbEntitySerializer.TagBattery)).Select(a => a))
                    {
                        XElement element = r;
                        AddCompanyFromXMLToContextAndSave(dbEntitySerializer, dBEntitySynchroniser, element);
                        var b = dbEntitySerializer.Products_PVBatterieFromXML_3_1(element);
                        AddProductToContextAndSave(b, dBEntitySynchroniser);
                        var dbBat = context.Products;
                        b = dbBat.OfType<Products_PVBattery>().First(p => p.ID == b.ID);
                        // All of these references are loaded before serialisation, so the saved
                        // XML includes the battery's related data.
                        b.BatteryApplicationsReference.Load();
                        b.BatteryConstructionsReference.Load();
                        b.BatteryFenceConstructionsReference.Load();
                        b.BatteryNormsReference.Load();
                        b.BatteryTypesReference.Load();
                        b.BatterieCapacityCurrentPoints.Load();
                        Save.AddDbXmlToSaveXmlList(b.ID, dbEntitySerializer.Products_PVBatteryToXML(b));
                        XmlBatteries.Add(b);
                    }
                    // Generator->
                    foreach (var r in data_3_1.Elements().Where(x => x.Name.LocalName.Equals(dbEntitySerializer.TagGenerator)).Select(a => a))
                    {
                        XElement element = r;
                        AddCompanyFromXMLToContextAndSave(dbEntitySerializer, dBEntitySynchroniser, element);
                        var g = dbEntitySerializer.Products_GeneratorFromXML_3_1(element);
                        AddProductToContextAndSave(g, dBEntitySynchroniser);
                        var dbGen = context.Products;
                        g = dbGen.OfType<Products_Generator>().First(p => p.ID == g.ID);
                        g.FuelsReference.Load();
                        Save.AddDbXmlToSaveXmlList(g.ID, dbEntitySerializer.Products_GeneratorToXML(g));
                        XmlGenerators.Add(g);
                    }

                    // Inverter OffGrid->
                    foreach (var r in data_3_1.Elements().Where(x => x.Name.LocalName.Equals(dbEntitySerializer.TagInverterOffGrid)).Select(a => a))
                    {
                        XElement element = r;
                        AddCompanyFromXMLToContextAndSave(dbEntitySerializer, dBEntitySynchroniser, element);
                        var i = dbEntitySerializer.Products_PVInvBidirectionalFromXML_3_1(element);
                        AddProductToContextAndSave(i, dBEntitySynchroniser);
                        var dbInv = context.Products;
                        i = dbInv.OfType<Products_PVInvBidirectional>().First(p => p.ID == i.ID);
                        i.InvBiDirectEfficiencyPoints.Load();
                        Save.AddDbXmlToSaveXmlList(i.ID, dbEntitySerializer.Products_PVInvBidirectionalToXML(i));
                        XmlOffGridInverters.Add(i);
                    }

                    // One SaveChanges call covers every product category imported above.
                    context.SaveChanges();
                }
            }
        }

        /// <summary>
        /// Handles the newer format without touching the database. Each element queues a company
        /// and a product for SynchroniseDb, builds a separate entity for the cache, and registers
        /// the original element unchanged for saving.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ImportProductsFromProject(DBEntitySerializer serializer, XContainer data)
        {
            foreach (var r in data.Elements().Where(x => x.Name.LocalName.Equals(serializer.TagPvModule)).Select(a => a))
            {
                XElement element = r;
                CompaniesToSynchronise.Add(serializer.CompanyFromXml(element));
                ProductsToSynchronise.Add(serializer.PVModuleFromXml(element));

                var m = serializer.Products_PVModuleFromXML(element);
                XmlPvModules.Add(m);
                Save.AddDbXmlToSaveXmlList(m.ID, element);
            }

            // Inverter->
            foreach (var r in data.Elements().Where(x => x.Name.LocalName.Equals(serializer.TagInverter)).Select(a => a))
            {
                XElement element = r;
                CompaniesToSynchronise.Add(serializer.CompanyFromXml(element));
                ProductsToSynchronise.Add(serializer.PVInvGridConnFromXml(element));

                var i = serializer.Products_PVInvGridConnFromXML(element);
                XmlInverters.Add(i);
                Save.AddDbXmlToSaveXmlList(i.ID, element);
            }

            // Batteries-
            foreach (var r in data.Elements().Where(x => x.Name.LocalName.Equals(serializer.TagBattery)).Select(a => a))
            {
                XElement element = r;
                CompaniesToSynchronise.Add(serializer.CompanyFromXml(element));
                ProductsToSynchronise.Add(serializer.PVBatteryFromXml(element));

                var k = serializer.Products_PVBatterieFromXML(element);
                XmlBatteries.Add(k);
                Save.AddDbXmlToSaveXmlList(k.ID, element);
            }

            // Generator->
            foreach (var r in data.Elements().Where(x => x.Name.LocalName.Equals(serializer.TagGenerator)).Select(a => a))
            {
                XElement element = r;
                CompaniesToSynchronise.Add(serializer.CompanyFromXml(element));
                ProductsToSynchronise.Add(serializer.GeneratorFromXml(element));

                var g = serializer.Products_GeneratorFromXML(element);
                XmlGenerators.Add(g);
                Save.AddDbXmlToSaveXmlList(g.ID, element);
            }

            // Inverter OffGrid->
            foreach (var r in data.Elements().Where(x => x.Name.LocalName.Equals(serializer.TagInverterOffGrid)).Select(a => a))
            {
                XElement element = r;
                CompaniesToSynchronise.Add(serializer.CompanyFromXml(element));
                ProductsToSynchronise.Add(serializer.PVInvBidirectionalFromXml(element));

                var i = serializer.Products_PVInvBidirectionalFromXML(element);
                XmlOffGridInverters.Add(i);
                Save.AddDbXmlToSaveXmlList(i.ID, element);
            }

            // Tariff Economy->
            foreach (var r in data.Elements().Where(x => x.Name.LocalName.Equals(serializer.TagTarif)).Select(a => a))
            {
                XElement element = r;
                TariffToSynchronize.Add(serializer.TariffFromXml(element));

                // For the cache, TariffFromXml is called a second time instead of reusing the
                // queued result.
                var t = serializer.TariffFromXml(element);
                XmlTariffs.Add(t);
                Save.AddDbXmlToSaveXmlList(t.ID, element);
            }
        }

        /// <summary>
        /// Returns true for the older database format, whose products are imported into the
        /// database at once, and false for the newer format, whose products are only queued. The
        /// element returned by the format test replaces the one that was loaded and is what gets
        /// imported.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool ExtractV20DBFile(string dbFile)
        {
            using (DBEntitySerializer dbSerializer = new DBEntitySerializer())
            {
                var x = LoadXElementSafely(dbFile);
                bool TestIfDbIsV31;
                x = dbSerializer.TestIfDb_3_5(x, out TestIfDbIsV31);
                if (TestIfDbIsV31)
                {
                    ImportProductsFromProject(dbSerializer, x);
                    return false;
                }
                ImportV20Products(dbSerializer, x);
                return true;
            }
        }

        /// <summary>
        /// Version 3 and lower use the old economy reader and return the feed-in tariff file name
        /// stored there. Newer files are loaded into the model's economy object and return the
        /// default resource name.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static string LoadEconomy(string a, int version)
        {
            var b = new EconomyPersistierung
            {
                EconomyModel = ModelClass.Instance.EconomyModel
            };
            if (version < 4)
            {
                PVEconomy tempPvEconomy = b.LoadOldEconomy(a);
                return tempPvEconomy.Input.EinspeisetarifFilename;
            }

            b.Load(a);
            return Properties.Resources.RS_DefaultEinspeisetarif;
        }

        /// <summary>
        /// Rebuilds the module and inverter records embedded in the project XML into the older
        /// import format, imports them into the database, caches them, rewrites the inverter IDs
        /// used in the connections, and saves once. It returns at once when a separate database
        /// file exists.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ExtractLegacyDBFile(PVData pvData)
        {
            if (File.Exists(ProgramConfiguration.ConfigInfo.DbZipPath))
                return;

            PVDataDatenbanken odsXml = pvData.Datenbanken;
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>())
            {
            var importer = new Version20Importer(context);

            AlsavexEventHandlerWithConfirmation confirmationEvent = null;
            if (WithMessageBox)
                confirmationEvent = (object sender, AlsavexEventArgs e, ref bool hasChanged) =>
                                           {
                                               hasChanged = false;

                                               if (MessageBox.Show(e.ToString(), Properties.Resources.rs_Bestaetigung, MessageBoxButtons.OKCancel) == DialogResult.Cancel)
                                               {
                                                   hasChanged = true;
                                               }
                                           };

            foreach (PVDataDatenbankenModuleDB modDB in odsXml.ModuleDB)
            {
                Version20.PV_Module mod = null;
                // Each record becomes a root element named after the format type, with a Data
                // child whose elements are the field ID and value pairs, plus company and
                // cell-type sections. Every field ID must therefore be a valid XML element name.
                var x = new XElement((XName)typeof(ODSFormat20).Name, new XElement("Data", modDB.Felder.Select(a => new XElement(a.Id, a.Value))),
                                    new XElement(typeof(Company).Name, new XElement("Data", modDB.Unternehmen.Select(a => new XElement(a.Id, a.Value)))),
                                    new XElement(typeof(Version20.PV_CellTyp).Name, new XElement("Data", modDB.ZellTyp.Select(a => new XElement(a.Id, a.Value)))));
                Version20.PVEntities.EntFromXML20(x, ref mod);

                importer.ImportPVModule20(mod);

                var dbMod = context.Products;
                // First throws if the imported module cannot be found again by its ID.
                Products_PVModule m = dbMod.OfType<Products_PVModule>().First(p => p.ID == mod.ID);
                m.CompanyReference.Load();
                m.PV_CellTypeReference.Load();

                Save.AddDbEntryToSaveXmlList(m.ID, m, context);
                XmlPvModules.Add(m);
            }

            // Inverter->
            foreach (PVDataDatenbankenWechselrichterDB inverterXml in odsXml.WechselrichterDB)
            {
                Version20.PV_InvGridConn inv = null;
                var x = new XElement((XName)typeof(ODSFormat20).Name, new XElement("Data", inverterXml.Felder.Select(a => new XElement(a.Id, a.Value))),
                                    new XElement(typeof(Company).Name, new XElement("Data", inverterXml.Unternehmen.Select(a => new XElement(a.Id, a.Value)))));
                Version20.PVEntities.EntFromXML20(x, ref inv);
                importer.ImportInv20(inv);
                var inverterService = new InverterGridConService() { Context = context };
                var g = inverterService.GetInverterFromId(inv.ID);

                Save.AddDbEntryToSaveXmlList(g.ID, g, context);
                XmlInverters.Add(g);
            }

            // Maps each inverter ID field to its GUID field. Only the first record for an ID is
            // kept, and a record without either field throws when .Value is read from the null
            // FirstOrDefault result.
            var guids = new Dictionary<Guid, string>();
            foreach (var invDB in pvData.Datenbanken.WechselrichterDB)
            {
                var guid = new Guid(invDB.Felder.FirstOrDefault(a => a.Id.Equals(DBEntitySerializer.INVERTER_ID_TAG)).Value);
                if (!guids.ContainsKey(guid))
                    guids.Add(guid, invDB.Felder.FirstOrDefault(a => a.Id.Equals(DBEntitySerializer.INVERTER_GUID_TAG)).Value);
            }

            // Every inverter reference in the connections is replaced by the ID that
            // ChangeInvIDForParallelMode returns, so that LoadWrObj later looks up the rewritten
            // ID.
            for (int j = 0; j < pvData.Wechselrichter.Verschaltung.Count(); j++)
            {
                for (int k = 0; k < pvData.Wechselrichter.Verschaltung[j].WRObj.Count(); k++)
                {
                    pvData.Wechselrichter.Verschaltung[j].WRObj[k].InverterID =
                        importer.ChangeInvIDForParallelMode(new Guid(pvData.Wechselrichter.Verschaltung[j].WRObj[k].InverterID), guids).ToString();
                }
            }

            context.SaveChanges();
            }
        }

        /// <summary>
        /// The connection list is cleared first. For an empty 3D project, the method returns with
        /// the list empty and the limits and criteria unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadWechselrichter(PVDataWechselrichter xml)
        {
            QuareTix.PV.Main.Inverter.VerschaltungsListe verschaltungsListe = ModelClass.Instance.InverterData.Verschaltungen;
            verschaltungsListe.Clear();
            if (QuareTix.PV.Main.Visual3D.Visual3DController.EmptyProjectAnd3D)
                return;

            foreach (PVDataWechselrichterVerschaltung s in xml.Verschaltung)
            {
                verschaltungsListe.Add(LoadPvSystem(s));
            }

            // Limits and criteria are loaded after the connections and are taken from the same XML
            // section.
            LoadGrenzen(xml.Verschaltungsgrenzen, ModelClass.Instance.InverterData.Verschaltungsgrenzen, ModelClass.Instance.ACNetz);
            LoadVerschaltungskriterien(xml.Verschaltungskriterien, ModelClass.Instance.InverterData.Verschaltungskriterien);
        }

        /// <summary>
        /// Init sets up the cable list before anything is read. When LoadAcNetz says to skip
        /// cables, the list stays as Init left it; otherwise the cable entries in the XML are
        /// matched to it by index, so the XML needs at least as many of them as Init created.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadAnlagenNetz(PVData xml)
        {
            CableModel kabelData = ModelClass.Instance.KabelData;
            ACNetzModel acNetz = ModelClass.Instance.ACNetz;
            PVDataKabel xmlKabel = xml.Kabel;
            kabelData.Init();

            if (LoadAcNetz(xml, acNetz))
                return;

            for (int i = 0; i < kabelData.Kabelliste.Count; i++)
            {
                LoadKabel(xmlKabel.KabelObjekt[i], kabelData.Kabelliste[i]);
            }
        }

        /// <summary>
        /// Loads the AC values and then each tracker cable by index. Missing materials default to
        /// 0, a missing DC link to -1, a missing DC switch to 0, and missing breaker texts to empty
        /// strings. Cable sizes are adjusted to the unit system only after all values are in.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadKabel(PVDataKabelKabelObjekt PVDataKabelObjekt, AKabel Kabelobjekt)
        {
            LoadWerteType(Kabelobjekt.KabellaengeAc, PVDataKabelObjekt.KabellaengeAC);
            LoadWerteType(Kabelobjekt.QuerschnittAc, PVDataKabelObjekt.QuerschnittAC);
            Kabelobjekt.KabelMaterialAC = (PVDataKabelObjekt.KabelMaterialAC == null ? 0 : PVDataKabelObjekt.KabelMaterialAC.Value.ToInt());
            Kabelobjekt.FI = PVDataKabelObjekt.FI ?? "";
            Kabelobjekt.Leitungsschutzschalter = PVDataKabelObjekt.Leitungsschutzschalter ?? "";

            for (int i = 0; i < Kabelobjekt.MppKabelListe.Count; i++)
            {
                MppKabel mppKabel = Kabelobjekt.MppKabelListe[i];
                PVDataKabelKabelObjektMPPKabel mppKabelXml = PVDataKabelObjekt.MPPKabel[i];
                LoadWerteType(mppKabel.KabellaengeDc, mppKabelXml.KabellaengeDC);
                LoadWerteType(mppKabel.QuerschnittDc, mppKabelXml.QuerschnittDC);
                mppKabel.DCKabelMaterial = (mppKabelXml.KabelMaterialDC == null ? 0 : mppKabelXml.KabelMaterialDC.Value.ToInt());
                mppKabel.DCVerknüpfung = (mppKabelXml.DCVerknuepfung == null ? -1 : mppKabelXml.DCVerknuepfung.Value.ToInt());
                mppKabel.DCTrennschalter = (mppKabelXml.DCTrenner == null ? 0 : mppKabelXml.DCTrenner.Value.ToInt());

                LoadWerteType(mppKabel.KabellaengeString, mppKabelXml.KabellaengeString);
                LoadWerteType(mppKabel.QuerschnittString, mppKabelXml.QuerschnittString);
                mppKabel.StringKabelMaterial = (mppKabelXml.KabelMaterialString == null ? 0 : mppKabelXml.KabelMaterialString.Value.ToInt());
            }
            Kabelobjekt.ResetCableSizesToFitUnitSystem();
        }

        /// <summary>
        /// A missing weather file shows a notice and falls back to the default path. An existing
        /// one is run through the weather import first, and any import failure is ignored. In both
        /// cases the resulting path is set on the model.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadMeteoData(MeteoModel meteoData, string xmlMeteo)
        {
            StartPageViewModel.GetInstance().AddNotification();
            if (!File.Exists(xmlMeteo))
            {
                StartPageViewModel.GetInstance().FileNotExistsMessage(Path.GetFileName(xmlMeteo));

                xmlMeteo = ProgramConfiguration.ConfigInfo.MeteoDefaultPath;
            }
            else
            {
                try
                {
                    var importer = new MeteoSynApi.MeteoSynApi();
                    importer.ImportWbv(xmlMeteo);
                }
                catch (Exception)
                {
                }
            }
            meteoData.SetMeteoFile(xmlMeteo);
        }

        /// <summary>
        /// LeereAnlage is taken from the XML count before anything else, so an empty 3D project
        /// returns with no module areas. The list is cleared and then refilled to the XML count
        /// with placeholder names, which LoadPvModulData overwrites with the saved names.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadModulfelder(PVDataModulfelder[] modulfelderXml)
        {
            ModuleAreaList modulfelder = ModelClass.Instance.PVModule.Modulfelder;
            ModelClass.Instance.Visual3DModel.LeereAnlage = modulfelderXml.Length == 0;
            modulfelder.Clear();
            if (QuareTix.PV.Main.Visual3D.Visual3DController.EmptyProjectAnd3D)
                return;

            while (modulfelder.Count < modulfelderXml.Length)
            {
                modulfelder.Add(new ModuleArea(Guid.NewGuid(), Properties.Resources.RS_Modulflaeche + " " + (modulfelder.Count - 1)));
            }

            // Roof label positions are read only after the list has its final size, because each
            // roof file is stored at a module area's index.
            Load_PhotoLabelPositions(ProgramConfiguration.ConfigInfo.RoofFileNames());

            for (int i = 0; i < modulfelder.Count; i++)
            {
                LoadPvModulData(modulfelderXml[i], modulfelder[i]);
            }
        }

        /// <summary>
        /// The off-grid loader receives the file version so it can choose its own format handling.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadOffGrid(string offGridXmlPath, int version)
        {
            var offGridLoader = new OffGridProjectLoading.OffGridFileLoader(version);
            offGridLoader.Load(offGridXmlPath);
        }

        /// <summary>
        /// Loads the older project data layout. Site and customer address are both filled from the
        /// customer section, ZIP code and country are set empty, and the start page is told that an
        /// old format was opened.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadProjectData(PVDataProjektdaten xmlProjDaten)
        {
            if (xmlProjDaten == null)
                return;

            ProjectdataModel model = ModelClass.Instance.ProjectData;

            model.Bearbeiterin.Value = xmlProjDaten.Bearbeiterin.Value;

            // The project picture is stored as Base64 text and decoded to an image here.
            Image temp = new XmlHelper().Base64ToImage(xmlProjDaten.Projektabbildung.Value);
            model.Projektabbildung.Value = temp;
            model.Projektbeschreibung.Value = xmlProjDaten.Projektbeschreibung.Value;
            model.Projektnummer.Value = xmlProjDaten.Projektnummer.Value;
            model.Projekttitel.Value = xmlProjDaten.Projekttitel.Value;
            model.AnlagenStandort.City.Value = xmlProjDaten.Projektstandort.Value;

            PVDataProjektdatenKundendaten kundendaten = xmlProjDaten.Kundendaten;
            model.AnlagenStandort.RoadAndNumber.Value = kundendaten.Adresse1.Value;
            model.AnlagenStandort.City.Value = kundendaten.Adresse2.Value;
            model.AnlagenStandort.State.Value = kundendaten.Land.Value;
            model.AnlagenStandort.ZIPCode.Value = string.Empty;
            model.AnlagenStandort.Country.Value = string.Empty;

            model.KundenAdresse.RoadAndNumber.Value = kundendaten.Adresse1.Value;
            model.KundenAdresse.City.Value = kundendaten.Adresse2.Value;
            model.KundenAdresse.State.Value = kundendaten.Land.Value;
            model.KundenAdresse.ZIPCode.Value = string.Empty;
            model.KundenAdresse.Country.Value = string.Empty;

            CustomerData customData = model.CustomerDetails;
            customData.Kundennummer.Value = kundendaten.Kundennummer.Value;
            customData.Ansprechpartner.Value = kundendaten.Ansprechpartner.Value;
            customData.Unternehmen.Value = kundendaten.Unternehmen.Value;
            customData.Telefon.Value = kundendaten.Telefon.Value;
            customData.Telefax.Value = kundendaten.Telefax.Value;
            customData.Mail.Value = kundendaten.Mail.Value;

            StartPageViewModel.GetInstance().SetOldProjectFormat(true);
        }

        /// <summary>
        /// Loads the V1 layout through LoadWerteType, so each field it reads this way must be
        /// present except the optional commissioning date and address lines.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadProjectDataV1(PVDataProjektdatenV1 xmlProjDaten)
        {
            if (xmlProjDaten == null)
                return;

            ProjectdataModel model = ModelClass.Instance.ProjectData;

            LoadWerteType(model.Bearbeiterin, xmlProjDaten.Bearbeiterin);


            if (xmlProjDaten.InbetriebnahmeDatum != null)
            {
                // The date is parsed with the invariant culture, so the result does not depend on
                // the machine's regional settings.
                model.InbetriebnahmeDatum.Value = Convert.ToDateTime(xmlProjDaten.InbetriebnahmeDatum.Value, CultureInfo.InvariantCulture);
            }

            Image temp = new XmlHelper().Base64ToImage(xmlProjDaten.Projektabbildung.Value);
            model.Projektabbildung.Value = temp;
            LoadWerteType(model.Projektbeschreibung, xmlProjDaten.Projektbeschreibung);
            LoadWerteType(model.Projektnummer, xmlProjDaten.Projektnummer);

            model.Projekttitel.Value = xmlProjDaten.Projekttitel.Value;

            LoadWerteType(model.AnlagenStandort.City, xmlProjDaten.AnlagenStandort.City);
            LoadWerteType(model.AnlagenStandort.Country, xmlProjDaten.AnlagenStandort.Contry);
            LoadWerteType(model.AnlagenStandort.RoadAndNumber, xmlProjDaten.AnlagenStandort.RoadAndNumber);
            LoadWerteType(model.AnlagenStandort.State, xmlProjDaten.AnlagenStandort.State);
            LoadWerteType(model.AnlagenStandort.ZIPCode, xmlProjDaten.AnlagenStandort.ZIPCode);

            if (xmlProjDaten.AnlagenStandort.Anschrift != null)
                LoadWerteType(model.AnlagenStandort.Anschrift, xmlProjDaten.AnlagenStandort.Anschrift);
            
            LoadWerteType(model.KundenAdresse.City, xmlProjDaten.KundenAdresse.City);
            LoadWerteType(model.KundenAdresse.Country, xmlProjDaten.KundenAdresse.Contry);
            LoadWerteType(model.KundenAdresse.RoadAndNumber, xmlProjDaten.KundenAdresse.RoadAndNumber);
            LoadWerteType(model.KundenAdresse.State, xmlProjDaten.KundenAdresse.State);
            LoadWerteType(model.KundenAdresse.ZIPCode, xmlProjDaten.KundenAdresse.ZIPCode);
            if (xmlProjDaten.KundenAdresse.Anschrift != null)
                LoadWerteType(model.KundenAdresse.Anschrift, xmlProjDaten.KundenAdresse.Anschrift);

            CustomerData customData = model.CustomerDetails;
            PVDataProjektdatenV1KundenAdresseCustomerDetails cData = xmlProjDaten.KundenAdresse.CustomerDetails;
            LoadWerteType(customData.Kundennummer, cData.Kundennummer);
            LoadWerteType(customData.Ansprechpartner, cData.Ansprechpartner);
            LoadWerteType(customData.Unternehmen, cData.Unternehmen);
            LoadWerteType(customData.Telefon, cData.Telefon);
            LoadWerteType(customData.Telefax, cData.Telefax);
            LoadWerteType(customData.Mail, cData.Mail);
        }

        /// <summary>
        /// Returns null after showing an error when the file is missing; otherwise it deserialises
        /// the file with a reader that does not resolve external resources.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static PVData LoadProjectFile(string projectFile)
        {
            if (!File.Exists(projectFile))
            {
                string message = String.Format(Properties.Resources.RS_Datei_nicht_gefunden, projectFile);
                MessageBox.Show(message, Properties.Resources.RS_Fehler);
                return null;
            }
            using (TextReader tr = new StreamReader(projectFile))
            {
                var serializer = new XmlSerializer(typeof(PVData));
                return serializer.Deserialize(CreateSafeXmlReader(tr)) as PVData;
            }
        }

        /// <summary>
        /// Assigns each roof file to a module area by the number in its name: "Roof2D" maps to
        /// index 0, "roof2d3" to index 3, and a name whose rest is not a number, such as "Roof2D3",
        /// also falls to 0 because TryParse leaves 0. Indexes beyond the area count are skipped.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void Load_PhotoLabelPositions(IEnumerable<string> fileNames)
        {
            foreach (string file in fileNames)
            {
                using (TextReader tr = new StreamReader(file))
                {
                    var serializer = new XmlSerializer(typeof(Roof2D));
                    string fileText = Path.GetFileNameWithoutExtension(file);
                    int idx = 0;
                    if (fileText != "Roof2D")
                    {
                        string id = fileText.Replace("roof2d", "");
                        int.TryParse(id, out idx);
                    }
                    if (idx < ModelClass.Instance.PVModule.Modulfelder.Count)
                    {
                        ModelClass.Instance.PVModule.Modulfelder[idx].Roof2D = serializer.Deserialize(CreateSafeXmlReader(tr)) as Roof2D;
                    }
                }
            }
        }

        /// <summary>
        /// The XmlResolver is set to null so that the reader does not fetch external entities or
        /// DTDs. Only significant whitespace is reported, and normalisation is turned on.
        /// </summary>
        private static XmlTextReader CreateSafeXmlReader(TextReader textReader)
        {
            return new XmlTextReader(textReader)
            {
                WhitespaceHandling = WhitespaceHandling.Significant,
                Normalization = true,
                XmlResolver = null
            };
        }

        /// <summary>
        /// The DTD is parsed but no resolver is set, entity expansion is capped at 10,000,000
        /// characters, and whitespace is dropped. The reader is disposed once the element has been
        /// built.
        /// </summary>
        private static XElement LoadXElementSafely(string path)
        {
            var settings = new XmlReaderSettings
            {
                IgnoreWhitespace = true,
                DtdProcessing = DtdProcessing.Parse,
                MaxCharactersFromEntities = 10000000,
                XmlResolver = null
            };
            using (XmlReader reader = XmlReader.Create(path, settings))
            {
                return XElement.Load(reader);
            }
        }

        /// <summary>
        /// Updates the stored application ID and copies the system type and financial-analysis
        /// settings into SystemData. Two legacy economy IDs are mapped to the default-values ID,
        /// and for certain combinations of the saved application and the running program ID, the
        /// system type is remapped.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void AdaptProgrammDetailsToOldCode(PVData xml)
        {
            xml.Applikation = ProgramConfiguration.ProgramInfo.UpdateOldProgramId(xml.Applikation);

            ModelClass.Instance.SystemData.ID = xml.AnlagenTyp.SystemType;
            ModelClass.Instance.SystemData.WithFinancialAnalysis = xml.AnlagenTyp.WithFinancialAnalysis;
            if (ModelClass.Instance.SystemData.WithFinancialAnalysis)
                ModelClass.Instance.SystemData.EcononmyID = xml.AnlagenTyp.FinancialAnalysisType == "Delphi" ||
                                                  xml.AnlagenTyp.FinancialAnalysisType == DBQuareTixDefaults.EconomyUseDelphi
                                                      ? DBQuareTixDefaults.EconomyUseDefaultValues
                                                      : xml.AnlagenTyp.FinancialAnalysisType;

            if (xml.Applikation.Contains("PVSOL premium")
                && ((ProgramConfiguration.ProgramInfo.ProgrammId.Equals("PVSOLpremium2013"))
                    || ProgramConfiguration.ProgramInfo.ProgrammId.Contains("Studienversion")))
            {
                // The two checks run one after the other: "0" becomes "2" and "1" becomes "3". A
                // "0" therefore does not reach "3", because after the first check it is "2".
                if (ModelClass.Instance.SystemData.ID == "0")
                    ModelClass.Instance.SystemData.ID = "2";
                if (ModelClass.Instance.SystemData.ID == "1")
                    ModelClass.Instance.SystemData.ID = "3";
            }
            if ((xml.Applikation.Contains("PVSOLskyline") || xml.Applikation.Contains("PVSOLextreme"))
                && (ProgramConfiguration.ProgramInfo.ProgrammId.Equals("PVSOLpremium2013") ||
                    ProgramConfiguration.ProgramInfo.ProgrammId.Contains("Studienversion")))
            {
                ModelClass.Instance.SystemData.ID = "3";
            }
        }

        /// <summary>
        /// When the file is missing, the method returns and both tariff models stay as they are.
        /// The demand tariff element is found by the model's type name and deserialised with
        /// DataContractSerializer. The production tariff list is then cleared and rebuilt from
        /// every element whose name matches.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadDemandTariff(string tariffPath, int version)
        {
            if (!File.Exists(tariffPath))
                return;

            XElement tariffXml = LoadXElementSafely(tariffPath);
            var typeName = ModelClass.Instance.DemandTariffModel.GetType().Name;

            XElement resultData = tariffXml.Elements().FirstOrDefault(x => x.Name.LocalName.Equals(typeName));

            var serializer = new DataContractSerializer(ModelClass.Instance.DemandTariffModel.GetType());

            var readerDemand = new QuareTix.PV.DB.Infrastructure.XmlConvertReader(resultData.CreateReader());
            ModelClass.Instance.DemandTariffModel = (DemandTariffModel)serializer.ReadObject(readerDemand);

            // The first existing entry is used only for its runtime type, which sets the
            // serializer and the element name; with no entries, a new model supplies that type.
            ProductionTariffModel tariffModel = ModelClass.Instance.ProductionTariffList.ProductionTariffModels.Count == 0
                ? new ProductionTariffModel()
                : ModelClass.Instance.ProductionTariffList.ProductionTariffModels[0];
            serializer = new DataContractSerializer(tariffModel.GetType());

            typeName = tariffModel.GetType().Name;

            IEnumerable<XElement> readerIn = tariffXml.Elements().Where
                (x => x.Name.LocalName.Equals(typeName));

            readerIn = readerIn.Select(a => a);

            // The readers are created lazily inside the loop below. They read from tariffXml, so
            // clearing the model list first does not affect them.
            var readerInv = readerIn.Select(a => new QuareTix.PV.DB.Infrastructure.XmlConvertReader(a.CreateReader()));

            ModelClass.Instance.ProductionTariffList.ProductionTariffModels.Clear();

            foreach (var reader in readerInv)
            {
                var tariff = (ProductionTariffModel)serializer.ReadObject(reader);

                if (version <= 4)
                {
                    if (ModelClass.Instance.ProjectData.InbetriebnahmeDatum == null)
                    {
                        tariff.InUseFrom = DateTime.Today;
                    }
                    // A year of 1 means the date was never set; for files of version 4 or lower it
                    // is then taken from the commissioning date. When there is no commissioning
                    // date, today is used.
                    if (tariff.InUseFrom.Year == 1 && ModelClass.Instance.ProjectData.InbetriebnahmeDatum != null)
                    {
                        tariff.InUseFrom = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value;
                    }

                    tariff.PayoutValidity = new List<int>();
                }

                ModelClass.Instance.ProductionTariffList.ProductionTariffModels.Add(tariff);
            }
        }

        /// <summary>
        /// Renames the module areas to the resource name followed by 1, 2, 3 and so on in list
        /// order. The photo plan files are renamed while the old name is still set, because
        /// RenameFiles needs both names. Every cluster gets the same name.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void RenamePvFieldsConsistently()
        {
            int i = 1;
            foreach (var modulfeld in ModelClass.Instance.PVModule.Modulfelder)
            {
                modulfeld.RoofRetranslate();
                string neuerName = Properties.Resources.RS_Modulflaeche + " " + (i);
                new PhotoPlan(modulfeld.ModulfeldId).RenameFiles(modulfeld.ModulflaechenName, neuerName);
                modulfeld.ModulflaechenName = neuerName;

                i++;
            }

            foreach (var cluster in ModelClass.Instance.Clusterkonfiguration.Clusters)
            {
                cluster.ClusterName = Properties.Resources.RS_System1;
            }
        }

        /// <summary>
        /// Total consumption is stored on the first module area, so at least one area has to exist
        /// when the consumption section is present and the project is not an empty 3D one.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadVerbrauch(PVDataVerbrauch xml)
        {
            if (xml == null)
                return;

            if (QuareTix.PV.Main.Visual3D.Visual3DController.EmptyProjectAnd3D)
                return;

            LoadWerteType(ModelClass.Instance.PVModule.Modulfelder[0].OwnConsumtion, xml.Gesamtverbrauch);
        }

        /// <summary>
        /// Builds one system from its inverter entries in saved order.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static QuareTix.PV.Main.Inverter.PvSystem LoadPvSystem(PVDataWechselrichterVerschaltung PvSystemXml)
        {
            var pvSystem = new QuareTix.PV.Main.Inverter.PvSystem();

            foreach (PVDataWechselrichterVerschaltungWRObj wrXml in PvSystemXml.WRObj)
            {
                pvSystem.Add(LoadWrObj(wrXml));
            }

            return pvSystem;
        }

        /// <summary>
        /// There is no null check here, so a missing XML element throws.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadWerteType(ValueForGui<string> entityData, WerteType wertetype)
        {
            entityData.Value = wertetype.Value.ToString();
        }

        /// <summary>
        /// Needs a non-null wertetype; the value goes through Convert.ToInt32.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadWerteType(ValueForGui<int> entityData, WerteType wertetype)
        {
            entityData.Value = Convert.ToInt32(wertetype.Value);
        }

        /// <summary>
        /// A missing element leaves the target's value unchanged, and any exception from the
        /// conversion sets it to 0.0; for example, the text "abc" loads as 0.0.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void LoadWerteType(ValueForGui<double> entityData, WerteType wertetype)
        {
            if (wertetype == null) return;
            try
            {
                entityData.Value = wertetype.Value.ToDouble();
            }
            catch
            {
                entityData.Value = 0.0;
            }
        }

        /// <summary>
        /// Rebuilds one inverter entry. The inverter is taken from the cache, then from the
        /// database, and then a default is chosen by the saved tracker count. Trackers are then
        /// resized and filled, and their reference lists are copied. InverterNotInDB is set when a
        /// default is used or when the reference count does not match the inverter.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static QuareTix.PV.Main.Inverter.WrObj LoadWrObj(PVDataWechselrichterVerschaltungWRObj wrxml)
        {
            QuareTix.PV.Main.Inverter.WrObj wrobj = new QuareTix.PV.Main.Inverter.WrObj();
            using (var db = IoCFactory.Resolve<PvDbContext>())
            {
                var inverter = XmlInverters.FirstOrDefault(i => i.ID == new Guid(wrxml.InverterID));
                var invGridConService = new InverterGridConService() { Context = db };

                if (inverter == null)
                {
                    inverter = invGridConService.GetInverterFromId(new Guid(wrxml.InverterID));
                }

                var importChangedInverter = inverter == null;

                if (inverter == null)
                {
                    InverterNotInDB = true;
                    // The default is chosen by the number of saved trackers and then reloaded
                    // through the service, so it has the same shape as inverters found by ID; it
                    // is also cached and registered for saving.
                    inverter = new DatabaseWrapper().DefaultInverter(wrxml.MPPListe.Count());
                    inverter = invGridConService.GetInverterFromId(inverter.ID);
                    XmlInverters.Add(inverter);
                    Save.AddDbEntryToSaveXmlList(inverter.ID, inverter, db);
                }

                wrobj.Haeufigkeit = wrxml.Haeufigkeit;
                wrobj.HasLeistungsoptimierer = wrxml.HatLeistungsOpt;

                // The tracker list is grown or trimmed to the saved length. New trackers borrow
                // the module area of the first saved tracker that has a part, or an empty ID when
                // none has one.
                var firstTeil = wrxml.MPPListe.Select(m => m.ModulfeldTeil).FirstOrDefault(t => t != null && t.Length > 0);
                while (wrobj.MppListe.Count < wrxml.MPPListe.Length)
                {
                    wrobj.MppListe.Add(new QuareTix.PV.Main.Inverter.MPPTracker(1, 9, firstTeil == null ? Guid.Empty : new Guid(firstTeil[0].ModulfeldId), wrobj.WrGuid));
                }
                while (wrobj.MppListe.Count > wrxml.MPPListe.Length)
                {
                    wrobj.MppListe.RemoveAt(wrobj.MppListe.Count - 1);
                }

                // ImportChangedInverter is true only when the saved inverter could not be found
                // and the default was used.
                wrobj.Inverter = new InverterWrapper(inverter) { ImportChangedInverter = importChangedInverter };

                // Trackers without a module area part get 0 modules in series and 0 strings;
                // otherwise only the first saved part supplies the counts and the area ID.
                for (int i = 0; i < wrobj.MppListe.Count; i++)
                {
                    if (wrxml.MPPListe[i].ModulfeldTeil == null)
                    {
                        wrobj.MppListe[i].NumberInSeries = 0;
                        wrobj.MppListe[i].Strings = 0;
                    }
                    else
                    {
                        wrobj.MppListe[i].NumberInSeries = wrxml.MPPListe[i].ModulfeldTeil[0].AnzahlInReihe;
                        wrobj.MppListe[i].Strings = wrxml.MPPListe[i].ModulfeldTeil[0].AnzahlStrings;
                        wrobj.MppListe[i].ModuleAreaID = new Guid(wrxml.MPPListe[i].ModulfeldTeil[0].ModulfeldId);
                    }

                    // Without a saved reference list, the tracker references come from the
                    // object's own AdaptMpPs and ForceMpps methods.
                    if (wrxml.MPPListe[i].MPPListe == null)
                    {
                        wrobj.AdaptMpPs();
                        if (wrxml.MPPListe[i].MPPListe == null)
                        {
                            wrobj.ForceMpps();
                        }
                    }
                    else
                    {
                        //Fill BezugsMPPs with default Value 
                        while (wrobj.MppListe[i].BezugsMPPs.Count < wrxml.MPPListe[i].MPPListe.Length)
                        {
                            wrobj.MppListe[i].BezugsMPPs.Add(0);
                        }
                        //get List with correct dimension
                        while (wrobj.MppListe[i].BezugsMPPs.Count > wrxml.MPPListe[i].MPPListe.Length)
                        {
                            wrobj.MppListe[i].BezugsMPPs.RemoveAt(wrobj.MppListe[i].BezugsMPPs.Count - 1);
                        }

                        // The reference list was first padded with zeros or trimmed to the saved
                        // length, so every saved entry is copied over by index, cast to int.
                        for (int j = 0; j < wrobj.MppListe[i].BezugsMPPs.Count; j++)
                        {
                            wrobj.MppListe[i].BezugsMPPs[j] = (int)wrxml.MPPListe[i].MPPListe[j];
                        }
                    }
                }
                // Set after all trackers are built, so that the inverter sees the final parallel
                // list.
                wrobj.Inverter.Eintrag = wrobj.ParallelList;

                // All tracker references are counted and compared with the inverter's MPP count;
                // for example, 2 trackers with 1 reference each give 2, which does not match an
                // inverter with 3 MPPs, so the flag is set.
                if (wrobj.MppListe.Sum(a => a.BezugsMPPs.Count) != wrobj.Inverter.NumberOfMpPs)
                {
                    InverterNotInDB = true;
                }
            }

            return wrobj;
        }

        /// <summary>
        /// The handler reports a change for every event and shows an OK-only dialog, with no option
        /// to cancel.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static AlsavexEventHandlerWithConfirmation MessageBoxShower()
        {
            AlsavexEventHandlerWithConfirmation func = (object sender, AlsavexEventArgs e, ref bool hasChanged) =>
            {
                hasChanged = true;
                MessageBox.Show(e.ToString(), Properties.Resources.rs_Bestaetigung, MessageBoxButtons.OK);
            };
            return func;
        }

        /// <summary>
        /// Wraps the element's single company in a list for the synchroniser; the returned change
        /// flag is ignored.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void AddCompanyFromXMLToContextAndSave(DBEntitySerializer mySerializer, DBEntitySynchroniser dbES, XElement pvCompany)
        {
            var companies = new List<Company>();
            companies.Add(mySerializer.CompanyFromXml(pvCompany));
            dbES.AddCompaniesToContext(companies);
        }

        /// <summary>
        /// Takes any product, not only modules, and wraps it in a list for the synchroniser; the
        /// result is ignored.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void AddProductToContextAndSave(Product pvModule, DBEntitySynchroniser db)
        {
            var products = new List<Product>();
            products.Add(pvModule);
            db.AddProductsToContext(products);
        }
    }
}
