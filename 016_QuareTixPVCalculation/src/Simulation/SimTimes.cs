/*
 * Fixed durations in seconds, set once by the static constructor.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    public static class SimTimes
    {
        public static int StundenImJahr;
        public static int EineStunde;
        public static int EinHalbeStunde;
        public static int EineMinute;
        public static int EinJahr;
        public static int Beginn0;
        public static int EineSekunde;

        static SimTimes()
        {
            StundenImJahr = 8760;
            EineStunde = 3600;
            EinHalbeStunde = EineStunde / 2;
            EineMinute = 60;
            // 8760 times 3600 gives 31,536,000 seconds, within int range; it is computed once, so
            // later changes to StundenImJahr do not reach it.
            EinJahr = StundenImJahr * EineStunde;
            Beginn0 = 0; 
            EineSekunde = 1;
        }
    }
}
