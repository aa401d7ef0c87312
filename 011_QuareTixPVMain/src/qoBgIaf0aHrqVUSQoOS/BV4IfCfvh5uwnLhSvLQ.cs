using System.Collections.Generic;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;

namespace c3Jy6pTuIdgrliFrQ1
{
    /// <summary>
    /// The automatic configurator of the inverter page (<see cref="VerschaltungsCalculator"/>
    /// under the names the page calls).
    /// </summary>
    class BV4IfCfvh5uwnLhSvLQ : VerschaltungsCalculator
    {
        private static BV4IfCfvh5uwnLhSvLQ _instance;

        protected BV4IfCfvh5uwnLhSvLQ()
        {
        }

        public static BV4IfCfvh5uwnLhSvLQ KoUQktlgylN()
        {
            return _instance ?? (_instance = new BV4IfCfvh5uwnLhSvLQ());
        }

        public void UHqQk8mZhmq()
        {
            SetDefaultToleranz();
        }

        public bool wDnQkOXAGIm(ModuleAreaList areas, List<Products_PVInvGridConn> inverters, FormMessage message)
        {
            return AlleVsBerechnen(areas, inverters, message);
        }

        public int CH1Qks2qb7k()
        {
            return VsAnzahl;
        }

        /// <summary>The best variant; throws when there is none.</summary>
        public AutomaticPvSystem dd5QkwqMhkU()
        {
            return GetFirstItem();
        }
    }
}
