/*
 * Provides one shared context type for power in kilowatts through Instance; the private
 * constructor names it "kW Power" with unit "kW" and empty minimum, maximum and initial values.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems

{
    public class kW_PowerContext : ContextType
    {

        #region static ContextType Instance

        private static readonly kW_PowerContext instance = new kW_PowerContext();

        public static kW_PowerContext Instance
        {
            get { return instance; }
        }

        #endregion

        #region Constructors

        private kW_PowerContext()
        {
            name = ("kW Power");
            unit = ("kW");
            this.minValue = "";
            this.maxValue = "";
            this.initialValue = "";
        }
        #endregion

    }




}
