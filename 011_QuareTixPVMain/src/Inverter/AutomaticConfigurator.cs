using System.Collections.Generic;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// The automatic configurator of the inverter page (<see cref="VerschaltungsCalculator"/>
    /// under the names the page calls).
    /// </summary>
    class AutomaticConfigurator : VerschaltungsCalculator
    {
        private static AutomaticConfigurator _instance;

        protected AutomaticConfigurator()
        {
        }

        public static AutomaticConfigurator GetInstance()
        {
            return _instance ?? (_instance = new AutomaticConfigurator());
        }

        public void SetDefaultTolerance()
        {
            SetDefaultToleranz();
        }

        public bool CalculateAllVariants(ModuleAreaList areas, List<Products_PVInvGridConn> inverters, FormMessage message)
        {
            return AlleVsBerechnen(areas, inverters, message);
        }

        public int VariantCount()
        {
            return VsAnzahl;
        }

        /// <summary>The best variant; throws when there is none.</summary>
        public AutomaticPvSystem GetBestVariant()
        {
            return GetFirstItem();
        }
    }
}
