/*
 * Pushes the shared economy model into a persistence object, writes it to the configured economy
 * zip path, runs the economy calculation through PvsolWrapper and reads the results back from the
 * same path. SaveXMLValues must run first because the calculation sees only what was saved, and
 * LoadXMLValues runs only when CalculateEconomy returns 0.
 */
#region Using directives

using QuareTix.PV.Calculation;
using QuareTix.PV.Main.ProgramConfiguration;

#endregion

namespace QuareTix.PV.Main.EconomyPVSOL
{
    public class EconomyController
    {
        private readonly EconomyPersistierung economyPersistierung;

        public EconomyController()
        {
            economyPersistierung = new EconomyPersistierung();
        }

        public void CalculateResults()
        {
            SaveXMLValues();

            PvsolWrapper wrap = new PvsolWrapper();

            if (wrap.CalculateEconomy() == 0)
            {
                LoadXMLValues();
            }
        }


        public void SaveXMLValues()
        {
            string path = ConfigInfo.EconomyZipPath;
            // Paths are set on the persistence object before anything is saved through it.
            global::EconomyConfiguration.EconomyPathInitializer.SetPaths(economyPersistierung);
            ModelClass.Instance.EconomyModel.PVLeistung = ModelClass.Instance.PVModule.GesamtGeneratorleistung;
            // Divides the yearly SI energy by 3.6e6 joules per kilowatt-hour, so 3.6e10 becomes
            // 10000.
            ModelClass.Instance.EconomyModel.ErzeugterStrom = ModelClass.Instance.Result.SimulationResults.PVGeneratorenergieAC.YearlyValueSI / 3.6e6;
            ModelClass.Instance.EconomyModel.DatumDerInbetriebnahme = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.ToOADate();
            economyPersistierung.EconomyModel = ModelClass.Instance.EconomyModel;
            economyPersistierung.Save(path);
        }

        public void LoadXMLValues()
        {
            economyPersistierung.Load(ConfigInfo.EconomyZipPath);
        }

    }
}
