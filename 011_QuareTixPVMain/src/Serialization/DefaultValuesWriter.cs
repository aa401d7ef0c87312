/*
 * Stores user default values as XML entries inside one zip archive at DefaultValuesUserPath. Each
 * Save*Defaults method takes the object that Serializer.GetProject or Serializer.GetOffGridDefault
 * returns, overwrites one section of it from a UI model, and passes the whole object to
 * SavePvDefaults or SaveOffGridDefaults. Those two methods write the XML to a fixed file on disk
 * and then replace the entry of the same name in the archive, so each save rewrites a complete
 * data set and not just the changed section. DeleteUserDefaults removes the archive, which
 * discards both kinds of defaults at once.
 */
using System.IO;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;

namespace QuareTix.PV.Main.Serialization {

    internal class DefaultValuesWriter {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void DeleteUserDefaults() {
            // The whole archive is deleted, so the PV entry and the off-grid entry are both lost,
            // not just one of them.
            if (File.Exists(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DefaultValuesUserPath))
                File.Delete(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DefaultValuesUserPath);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void SavePvDefaults(QuareTix.PV.Serialization.PVData pvData) {
            // This is the one step that SaveOffGridDefaults does not share. It runs before the
            // archive is opened and before the XML is written.
            new QuareTix.PV.Main.ProgramConfiguration.ConfigController().ResetDefaultTempDir();
            using (Ionic.Zip.ZipFile zipFile = new Ionic.Zip.ZipFile(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DefaultValuesUserPath)) {
                // The XML is first written to this file on disk and then added to the archive from
                // there. Nothing here deletes the file after the save.
                string pvDefaultPath = QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DefaultProjectPath;
                // AddFile throws when the archive already holds an entry with the same name, so
                // the old entry is removed first. The entry sits at the archive root, so its name
                // is the bare file name. The entry is removed only when present, so the first
                // save leaves the archive as it is.
                if (zipFile.ContainsEntry(Path.GetFileName(pvDefaultPath)))
                    zipFile.RemoveEntry(Path.GetFileName(pvDefaultPath));
                // The using block closes the writer before AddFile, so the complete XML is on disk
                // when the archive is saved.
                using (TextWriter textWriter = new StreamWriter(pvDefaultPath))
                    new XmlSerializer(typeof(QuareTix.PV.Serialization.PVData)).Serialize(textWriter, pvData);
                // The empty directory argument puts the entry at the archive root, which matches
                // the bare file name used for the lookup above.
                zipFile.AddFile(pvDefaultPath, "");
                zipFile.Save();
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void SaveOffGridDefaults(QuareTix.PV.Serialization.OffGridData offGridData) {
            // Follows the same remove, write, add and save order as SavePvDefaults, but uses
            // OffGridDefaultPath as both the disk file and the entry name.
            using (Ionic.Zip.ZipFile zipFile = new Ionic.Zip.ZipFile(QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DefaultValuesUserPath)) {
                string productValuesPath = QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.OffGridDefaultPath;
                if (zipFile.ContainsEntry(Path.GetFileName(productValuesPath)))
                    zipFile.RemoveEntry(Path.GetFileName(productValuesPath));
                using (TextWriter textWriter = new StreamWriter(productValuesPath))
                    new XmlSerializer(typeof(QuareTix.PV.Serialization.OffGridData)).Serialize(textWriter, offGridData);
                zipFile.AddFile(productValuesPath, "");
                zipFile.Save();
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveBatteryInverterDefaults(
          QuareTix.PV.Main.Cluster.BatteriewechselrichterModel batteriewechselrichterModel) {
            // Every cluster gets the same inverter model. If the cluster list is empty, nothing
            // changes, but the defaults are still saved.
            QuareTix.PV.Serialization.OffGridData offGridData = QuareTix.PV.Main.Serialization.Serializer.GetOffGridDefault();
            PVSOLpremium.OffGrid.OffGridDataExporter clusterWriter = new PVSOLpremium.OffGrid.OffGridDataExporter();
            foreach (var cluster in offGridData.ClustersData.Cluster) {
                clusterWriter.FillBatteryInverterData(batteriewechselrichterModel, cluster);
            }
            SaveOffGridDefaults(offGridData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveOffGridBatteryDefaults(
          QuareTix.PV.Main.Cluster.BatterieModelOffGrid batterieModelOffGridData) {
            QuareTix.PV.Serialization.OffGridData offGridData = QuareTix.PV.Main.Serialization.Serializer.GetOffGridDefault();
            // This is the same reference as offGridData, so the batteries filled in the loop are
            // part of the object passed to SaveOffGridDefaults.
            QuareTix.PV.Serialization.OffGridData offGridDataForEach = offGridData;
            PVSOLpremium.OffGrid.OffGridDataExporter clusterWriter = new PVSOLpremium.OffGrid.OffGridDataExporter();
            foreach (var cluster in offGridDataForEach.ClustersData.Cluster) {
                clusterWriter.FillBatteryData(batterieModelOffGridData, cluster.Batterie);
            }
            SaveOffGridDefaults(offGridData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveAcGridDefaults(QuareTix.PV.Main.Netz.ACNetzModel acNetzModel) {
            // Only the AC grid section of the returned object is overwritten. All other sections
            // are written back as they came from GetProject.
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            QuareTix.PV.Main.Serialization.Save.SaveAcSettings(pvData.ACNetz, acNetzModel);
            SavePvDefaults(pvData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveEfficiencyPointDefaults(QuareTix.PV.Main.Battery.BatterySystemModel batterySystemModel) {
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            // A battery system section is created when the data has none, so SaveEfficiencyPoints
            // always has a target to fill.
            if (pvData.Batteriesystem == null)
                pvData.Batteriesystem = new QuareTix.PV.Serialization.PVDataBatteriesystem();
            QuareTix.PV.Main.Serialization.Save.SaveEfficiencyPoints(pvData.Batteriesystem, batterySystemModel);
            SavePvDefaults(pvData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveChargeStrategyDefaults(QuareTix.PV.Main.Battery.BatterySystemModel batterySystemModel) {
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            // The same null guard as in SaveEfficiencyPointDefaults applies, so the charge
            // strategy can be stored even when no battery system was saved before.
            if (pvData.Batteriesystem == null)
                pvData.Batteriesystem = new QuareTix.PV.Serialization.PVDataBatteriesystem();
            QuareTix.PV.Main.Serialization.Save.SaveLadestrategieBatterie(pvData.Batteriesystem, batterySystemModel);
            SavePvDefaults(pvData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveMeteoDefaults(QuareTix.PV.Main.Meteo.MeteoModel meteoModel) {
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            // The argument order is model first and target second, the reverse of the other Save
            // helpers called in this class.
            QuareTix.PV.Main.Serialization.Save.SaveMeteoSimulationsParameter(meteoModel, pvData.Meteo);
            SavePvDefaults(pvData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveModuleLossDefaults(
          QuareTix.PV.Main.PvField.VerlustePVModul verlustePvModul) {
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            // SaveLoseSimulation is called once per module field, and each field's loss simulation
            // is replaced with the result built from the same model. Any loss data a field held
            // before is overwritten.
            foreach (var pvDataModulfelder in pvData.PVModule) {
                pvDataModulfelder.Verluste.VerlusteSimulation = QuareTix.PV.Main.Serialization.Save.SaveLoseSimulation(verlustePvModul);
            }
            SavePvDefaults(pvData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SavePriority1Defaults(QuareTix.PV.Main.Consumption.Prio prio) {
            QuareTix.PV.Serialization.OffGridData offGridData = QuareTix.PV.Main.Serialization.Serializer.GetOffGridDefault();
            // Only the first priority block of the consumption section is filled.
            // SavePriority2Defaults does the same for the second block.
            new PVSOLpremium.OffGrid.OffGridDataExporter().FillPrioData(prio, offGridData.Verbrauch.Prio1);
            SaveOffGridDefaults(offGridData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SavePriority2Defaults(QuareTix.PV.Main.Consumption.Prio prio) {
            QuareTix.PV.Serialization.OffGridData offGridData = QuareTix.PV.Main.Serialization.Serializer.GetOffGridDefault();
            new PVSOLpremium.OffGrid.OffGridDataExporter().FillPrioData(prio, offGridData.Verbrauch.Prio2);
            SaveOffGridDefaults(offGridData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveReportDefaults(QuareTix.PV.Main.Presentation.ReportModel reportModel) {
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            QuareTix.PV.Main.Serialization.Save.ReportModelToXml(pvData.Ergebnisse, reportModel);
            SavePvDefaults(pvData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveInterconnectionLimitDefaults(
          QuareTix.PV.Main.Inverter.VerschaltungsGrenzen verschaltungsGrenzen,
          QuareTix.PV.Main.Netz.ACNetzModel acNetzModel) {
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            // Two models feed a single section: the interconnection limits and the AC grid model
            // are both passed to SaveInverterGrid.
            QuareTix.PV.Main.Serialization.Save.SaveInverterGrid(pvData.Wechselrichter.Verschaltungsgrenzen, verschaltungsGrenzen, acNetzModel);
            SavePvDefaults(pvData);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static void SaveInterconnectionCriteriaDefaults(
          QuareTix.PV.Main.Inverter.VerschaltungsKriterien verschaltungsKriterien) {
            QuareTix.PV.Serialization.PVData pvData = QuareTix.PV.Main.Serialization.Serializer.GetProject();
            // Only the interconnection criteria inside the inverter section are replaced. The
            // interconnection limits stored there stay as loaded.
            QuareTix.PV.Main.Serialization.Save.SaveInverterCriteria(pvData.Wechselrichter.Verschaltungskriterien, verschaltungsKriterien);
            SavePvDefaults(pvData);
        }

        /// <summary>
        /// Every other member of the class is static, so none of them needs an instance. Creating
        /// one only runs the startup hook call.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public DefaultValuesWriter() => ObfuscatorRuntime.StartupHook.Initialize();
    }
}
