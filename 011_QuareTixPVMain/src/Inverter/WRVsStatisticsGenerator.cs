using System.Collections.Generic;
using qoBgIaf0aHrqVUSQoOS;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Computes every inverter wiring variant for the module areas and inverters of the
    /// parameters; the work is done by the variant generator it extends.
    /// </summary>
    class WRVsStatisticsGenerator : LSDTExfWeAB7SeUJI8t
    {
        private static WRVsStatisticsGenerator _instance;

        protected WRVsStatisticsGenerator()
        {
        }

        public static WRVsStatisticsGenerator GetInstance()
        {
            return _instance ?? (_instance = new WRVsStatisticsGenerator());
        }

        public void SetParameter(AutomaticVsDTO parameter)
        {
            alhQnUhpFXI(parameter);
        }

        /// <summary>setLabel reports progress; a true result stops the run.</summary>
        public List<AutomaticPvSystem> CalculateVariants(SetLabel setLabel)
        {
            return L0dQnAB7YZ7(setLabel);
        }
    }
}
