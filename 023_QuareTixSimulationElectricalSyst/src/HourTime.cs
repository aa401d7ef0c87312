/*
 * Supplies one shared context type for hour values through Instance; the private constructor sets
 * the name "h" and the unit "hour:minute" and leaves the minimum, maximum and initial values
 * empty.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    public class HourTime : ContextType
    {

        #region static ContextType Instance

        private static readonly HourTime instance = new HourTime();

        public static HourTime Instance
        {
            get { return instance; }
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Hour
        /// </summary>
        private HourTime()
        {
            name = ("h");
            unit = ("hour:minute");
            this.minValue = "";
            this.maxValue = "";
            this.initialValue = "";

        }
        #endregion

    }
}
