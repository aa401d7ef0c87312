/*
 * Request body of CalculatePvSystem. Each value is copied into a CalculationInput, and
 * NumberOfPvModules becomes PvModuleArea.
 */
namespace QuareTix.PV.Extension.WebService
{
    public class PvsolWsInput
    {
        public PvsolWsInput()
        { }

        public string Meteo { get; set; }
        public int NumberOfPvModules { get; set; }
        public double PvAreaOutput { get; set; }
        public double PvModulesAzimut { get; set; }
        public double PvModulesInclination { get; set; }
    }
}
