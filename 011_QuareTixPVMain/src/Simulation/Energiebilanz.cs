namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Keys of the energy balance tables in SimulationResults (which rows are totals, which row
    /// carries the mounting percentage). The meteo rows are built under MeteoTitleRow and the
    /// irradiation row test compares with MeteoEinstrahlung, so both name the same table.
    /// </summary>
    public static class Energiebilanz
    {
        public const string MeteoTitleRow = "Meteo";
        public const string MeteoEinstrahlung = MeteoTitleRow;
        public const string EnergiebilanzTitelPvFelder = "PvFelder";
        public const string EnergiebilanzTitelWRs = "Wechselrichter";
    }
}
