/*
 * Extension methods that sort Ladestrategie values into charge modes. Full and Equalizing count as
 * Uo charging and Float as float charging. BulkPhase, Boost and any other value count as neither.
 */
namespace QuareTix.SimulationElectricalSystems
{
    public static class Ladestrategien
    {
        /// <summary>
        /// An enum value that has no case of its own falls to default and gives false.
        /// </summary>
        public static bool IsUoLadung(this Ladestrategie strategie)
        {
            switch (strategie)
            {
                case Ladestrategie.BulkPhase: return false;
                case Ladestrategie.Boost: return false;
                case Ladestrategie.Full: return true;
                case Ladestrategie.Equalizing: return true;
                case Ladestrategie.Float: return false;
                default: return false;
            }
        }

        /// <summary>
        /// True only for Float, so no value passes both this test and IsUoLadung.
        /// </summary>
        public static bool IsFloatLadung(this Ladestrategie strategie)
        {
            switch (strategie)
            {
                case Ladestrategie.BulkPhase: return false;
                case Ladestrategie.Boost: return false;
                case Ladestrategie.Full: return false;
                case Ladestrategie.Equalizing: return false;
                case Ladestrategie.Float: return true;
                default: return false;
            }
        }
    }
}
