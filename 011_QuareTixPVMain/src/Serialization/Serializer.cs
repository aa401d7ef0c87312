/*
 * Reads the program's stored default settings from a zip archive in the user's config path and
 * copies them into model objects. Two XML files in the archive are deserialized with
 * XmlSerializer: one into PVData for general project defaults and one into OffGridData for
 * off-grid defaults. Load and OffGridFileLoader then copy the values into the model. LoadProjekt
 * applies every section to a whole model in one pass, while each smaller helper reads the archive
 * again and resets a single section.
 */
using System;
using System.Data.SqlServerCe;
using System.IO;
using System.Runtime.CompilerServices;
using System.Xml;
using System.Xml.Serialization;
using QuareTix.Common;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.Presentation;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Serialization;
using Ionic.Zip;
using OffGridProjectLoading;
using PVSOLpremium.OffGrid;

namespace QuareTix.PV.Main.Serialization
{
    /// <summary>
    /// Holds only static methods and no state, so every call reads and extracts the archive again
    /// instead of reusing an earlier result.
    /// </summary>
    internal class Serializer
    {
        /// <summary>
        /// Reads the project defaults once and applies them section by section to the passed model.
        /// The off-grid part depends on ModelClass.Instance.SystemData.OffGrid, not on the
        /// modelClass argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadProjekt(ModelClass modelClass)
        {
            // This call sits outside the try, so if reading the defaults throws, the finally block
            // and its write-back do not run.
            PVData projectData = GetProject();
            try
            {
                Load.LoadMeteoSimulationsparameter(modelClass.Meteo, projectData);
                Load.LoadReportConfig(projectData.Ergebnisse, modelClass.Result.ReportConfig);
                Load.LoadAcNetz(projectData, modelClass.ACNetz);

                Load.LoadEfficencyPoints(projectData.Batteriesystem, modelClass.BatterySystem);
                Load.LoadLadestrategieBatterie(projectData.Batteriesystem, modelClass.BatterySystem);

                // Every module area gets the losses of the first PVModule entry in the defaults,
                // however many areas the model has.
                foreach (ModuleArea area in modelClass.PVModule.Modulfelder)
                {
                    Load.LoadPVModulVerluste(area.Simulationsparameter, projectData.PVModule[0].Verluste);
                }

                // Besides the limits, this receives the AC network model that LoadAcNetz filled a
                // few lines above.
                Load.LoadGrenzen(projectData.Wechselrichter.Verschaltungsgrenzen,
                    modelClass.InverterData.Verschaltungsgrenzen,
                    modelClass.ACNetz);
                Load.LoadVerschaltungskriterien(projectData.Wechselrichter.Verschaltungskriterien,
                    modelClass.InverterData.Verschaltungskriterien);


                if (ModelClass.Instance.SystemData.OffGrid)
                {
                    // The loader is built with the version number stored in the defaults file,
                    // whereas the single helpers below pass ProgramInfo.FileVersion.
                    OffGridFileLoader loader = new OffGridFileLoader(projectData.Versionsnummer.ToInt());
                    // The off-grid defaults are read once and reused for every cluster; each
                    // cluster receives the values of the first default cluster, and keeps its own
                    // when the defaults hold none, as in the single helpers below.
                    OffGridData defaultValues = GetOffGridDefault();

                    foreach (ClusterModel cluster in modelClass.Clusterkonfiguration.Clusters)
                    {
                        // This is checked inside the loop, so when the model has no clusters the
                        // defaults' cluster count is never looked at.
                        if (defaultValues.ClustersData.Cluster.Length == 0)
                        {
                            break;
                        }

                        loader.LoadBatteryInverter(cluster.BattWechselrichter,
                            defaultValues.ClustersData.Cluster[0].Batteriewechselrichter);
                        loader.LoadBattery(cluster.Batterie, defaultValues.ClustersData.Cluster[0].Batterie);
                    }

                    loader.LoadPrio(modelClass.VerbrauchData.Prio1.Prio, defaultValues.Verbrauch.Prio1);
                    loader.LoadPrio(modelClass.VerbrauchData.Prio2.Prio, defaultValues.Verbrauch.Prio2);
                    // LastStart is forced to false after LoadPrio, overriding whatever value the
                    // defaults held for either priority.
                    modelClass.VerbrauchData.Prio1.Prio.LastStart.Value = false;
                    modelClass.VerbrauchData.Prio2.Prio.LastStart.Value = false;
                }
            }
            finally
            {
                // When the running program's FileVersion is greater than the version recorded in
                // the defaults, both default files are rewritten from the current model state.
                // Equal or newer defaults are left untouched. This runs even when a load step
                // above throws.
                if (ProgramInfo.FileVersion > projectData.Versionsnummer.ToFloat())
                {
                    // The PV defaults come from SaveXml for the current project path, and the
                    // off-grid defaults are exported from ModelClass.Instance.
                    DefaultValuesWriter.SavePvDefaults(
                        Serialization.Save.SaveXml(ConfigInfo.ProjectPath, true));

                    DefaultValuesWriter.SaveOffGridDefaults(
                        new OffGridDataExporter().CreateOffGridData(ModelClass.Instance));
                }
            }
        }

        /// <summary>
        /// Resets one battery inverter to the first default cluster's values. The model is left
        /// unchanged when the defaults contain no clusters.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadBattWechselrichter(BatteriewechselrichterModel battWechselrichter)
        {
            OffGridData defaultValues = GetOffGridDefault();
            if (defaultValues.ClustersData.Cluster.Length == 0)
            {
                return;
            }

            ClusterTypeBatteriewechselrichter batteriewechselrichter = defaultValues.ClustersData.Cluster[0].Batteriewechselrichter;
            new OffGridFileLoader(ProgramInfo.FileVersion)
                .LoadBatteryInverter(battWechselrichter, batteriewechselrichter);
        }

        /// <summary>
        /// Makes sure the user defaults archive exists, extracts the whole archive into the temp
        /// directory and deserializes the project XML from there. The temp directory is reset once
        /// reading has finished.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static PVData GetProject()
        {
            if (!File.Exists(ConfigInfo.DefaultValuesUserPath))
            {
                new ConfigController().ForceCopyDefaultFile();
            }

            PVData loadedPVData;
            
            using (ZipFile zip = new ZipFile(ConfigInfo.DefaultValuesUserPath))
            {
                // OverwriteSilently replaces files left over from an earlier extraction, so the
                // reader always sees the archive's current content.
                zip.ExtractAll(ConfigInfo.DefaultTempDir, ExtractExistingFileAction.OverwriteSilently);
                // The path is fixed by ConfigInfo and is expected to be among the extracted
                // entries. If it is missing, StreamReader throws FileNotFoundException.
                String fileName = ConfigInfo.DefaultProjectPath;
                using (TextReader reader = new StreamReader(fileName))
                using (XmlReader xmlReader = XmlReader.Create(reader, CreateSafeReaderSettings()))
                {
                    var x = new XmlSerializer(typeof(PVData));
                    loadedPVData = x.Deserialize(xmlReader) as PVData;
                }
            }

            // The reset happens only after a successful read, because an exception above skips it.
            var configController = new ConfigController();
            configController.ResetDefaultTempDir();

            return loadedPVData;
        }

        /// <summary>
        /// Same pattern as LoadBattWechselrichter: the first default cluster supplies the values,
        /// and the battery is left as it is when the defaults hold no clusters.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadBattery(BatterieModelOffGrid battery)
        {
            OffGridData defaultValues = GetOffGridDefault();
            if (defaultValues.ClustersData.Cluster.Length == 0)
            {
                return;
            }

            ClusterTypeBatterie clusterBattery = defaultValues.ClustersData.Cluster[0].Batterie;
            new OffGridFileLoader(ProgramInfo.FileVersion).LoadBattery(battery, clusterBattery);
        }


        /// <summary>
        /// The helpers from here on each call GetProject, which extracts the archive again, and
        /// then hand a single section to Load.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadMeteoSimulationsParameter(MeteoModel meteo)
        {
            PVData defaultValues = GetProject();
            Load.LoadMeteoSimulationsparameter(meteo, defaultValues);
        }

        /// <summary>
        /// Like LoadProjekt, this takes the first PVModule entry of the defaults as the source.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadPVModulData(ModuleArea module)
        {
            PVData defaultValues = GetProject();
            Load.LoadPvModulData(defaultValues.PVModule[0], module);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadAcNetzData(ACNetzModel acNetzModel)
        {
            PVData defaultValues = GetProject();
            Load.LoadAcNetz(defaultValues, acNetzModel);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadBatteryEfficency(BatterySystemModel batterySystem)
        {
            PVData projectData = GetProject();
            Load.LoadEfficencyPoints(projectData.Batteriesystem, batterySystem);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadBatteryLoadStrategy(BatterySystemModel batterySystem)
        {
            PVData projectData = GetProject();
            Load.LoadLadestrategieBatterie(projectData.Batteriesystem, batterySystem);
        }

        /// <summary>
        /// Returns the off-grid defaults. Callers read the first entry of ClustersData.Cluster and
        /// the Verbrauch priorities from the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static OffGridData GetOffGridDefault()
        {
            OffGridData loadedPVData;

            // As in GetProject, the factory defaults are copied first when no user copy exists
            // yet; unlike GetProject, the temp directory is not reset afterwards.
            if (!File.Exists(ConfigInfo.DefaultValuesUserPath))
            {
                new ConfigController().ForceCopyDefaultFile();
            }

            using (ZipFile zip = new ZipFile(ConfigInfo.DefaultValuesUserPath))
            {
                // The whole archive is extracted here too, even though only the off-grid file is
                // read afterwards.
                zip.ExtractAll(ConfigInfo.DefaultTempDir, ExtractExistingFileAction.OverwriteSilently);

                String fileName = ConfigInfo.OffGridDefaultPath;
                using (TextReader reader = new StreamReader(fileName))
                using (XmlReader xmlReader = XmlReader.Create(reader, CreateSafeReaderSettings()))
                {
                    var x = new XmlSerializer(typeof(OffGridData));
                    loadedPVData = x.Deserialize(xmlReader) as OffGridData;
                }
            }

            return loadedPVData;
        }

        /// <summary>
        /// Copies the losses of the first default PV module into the given loss object.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadPvLosses(VerlustePVModul pvProtection)
        {
            PVData projectData = GetProject();
            Load.LoadPVModulVerluste(pvProtection, projectData.PVModule[0].Verluste);
        }

        /// <summary>
        /// Loads the first priority's defaults with the program's file version, then clears
        /// LastStart in the same way as LoadProjekt.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadPrio1(Prio prio1)
        {
            OffGridData offGridData = GetOffGridDefault();
            PrioData defaultValues = offGridData.Verbrauch.Prio1;
            new OffGridFileLoader(ProgramInfo.FileVersion).LoadPrio(prio1, defaultValues);
            prio1.LastStart.Value = false;
        }

        /// <summary>
        /// Counterpart of LoadPrio1 for the second priority, reading Verbrauch.Prio2.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadPrio2(Prio prio2)
        {
            OffGridData offGridData = GetOffGridDefault();
            PrioData defaultValues = offGridData.Verbrauch.Prio2;
            new OffGridFileLoader(ProgramInfo.FileVersion).LoadPrio(prio2, defaultValues);
            prio2.LastStart.Value = false;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadReport(ReportModel reportModel)
        {
            PVData projectData = GetProject();
            Load.LoadReportConfig(projectData.Ergebnisse, reportModel);
        }

        /// <summary>
        /// The AC network model is passed on to LoadGrenzen together with the default limits, as in
        /// LoadProjekt.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void LoadVerschaltungsGrenzen(VerschaltungsGrenzen verschaltungsGrenzen, ACNetzModel modelClassNetz)
        {
            PVData defaultValues = GetProject();
            Load.LoadGrenzen(defaultValues.Wechselrichter.Verschaltungsgrenzen,
                verschaltungsGrenzen,
                modelClassNetz);
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static  void LoadVerschaltungsKriterien(VerschaltungsKriterien verschaltungsKriterien)
        {
            PVData projectData = GetProject();
            Load.LoadVerschaltungskriterien( projectData.Wechselrichter.Verschaltungskriterien, verschaltungsKriterien);
        }

        /// <summary>
        /// Shared by both readers: DTDs are skipped instead of processed, and with a null
        /// XmlResolver no external entities or documents are fetched while reading.
        /// </summary>
        private static XmlReaderSettings CreateSafeReaderSettings()
        {
            return new XmlReaderSettings
            {
                DtdProcessing = DtdProcessing.Ignore,
                XmlResolver = null
            };
        }
    }
}
