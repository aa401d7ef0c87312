/*
 * Carries the settings for one plant calculation and is passed whole to the calculation
 * controller. In the web service, the request fills the location, module and orientation fields.
 * Paths, database module values and efficiency bounds come from fixed service settings.
 */
namespace QuareTix.PV.Extension.WebService
{
    public class CalculationInput
    {
        public CalculationInput()
        { }

        public string MeteoLocationName { get; set; }

        /// <summary>
        /// The web service fills this from the request's NumberOfPvModules.
        /// </summary>
        public double PvModuleArea { get; set; }

        /// <summary>
        /// The web service fills this from the request's PvAreaOutput.
        /// </summary>
        public double PvModuleEfficiency { get; set; }

        public double PvModuleAreaDb { get; set; }

        public double PvModuleEfficiencyDb { get; set; }

        public double PvModulesInclination { get; set; }

        public double PvModulesAzimut { get; set; }

        public string XmlInputFile { get; set; }

        public string TempDir { get; set; }

        public string MeteoInfoFile { get; set; }

        public string DatabaseDir { get; set; }

        public double MaxSystemEfficientcy { get; set; }

        public double MinSystemEfficientcy { get; set; }
    }
}
