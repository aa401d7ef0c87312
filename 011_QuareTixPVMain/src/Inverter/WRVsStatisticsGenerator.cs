using System.Collections.Generic;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Computes every inverter wiring variant for the module areas and inverters of the
    /// parameters; the work is done by the variant generator it extends.
    /// </summary>
    class WRVsStatisticsGenerator : VariantGenerator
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
            SetSettings(parameter);
        }

        /// <summary>setLabel reports progress; a true result stops the run.</summary>
        public List<AutomaticPvSystem> CalculateVariants(SetLabel setLabel)
        {
            return Calculate(setLabel);
        }
    }
}
