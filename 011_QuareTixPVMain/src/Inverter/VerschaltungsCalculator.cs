using System.Collections.Generic;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Inverter.Dimensioning;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// The automatic wiring run as the result table uses it: calculate all variants, page
    /// through them, and the rating scale of the last run.
    /// </summary>
    class VerschaltungsCalculator : AutomaticVsManagement
    {
        private static VerschaltungsCalculator _instance;

        protected VerschaltungsCalculator()
        {
        }

        public static VerschaltungsCalculator Instance
        {
            get { return _instance ?? (_instance = new VerschaltungsCalculator()); }
        }

        /// <summary>Rating of the last run, null when it rated nothing.</summary>
        public PunkteAnlagenWr EGuete
        {
            get { return ErrorHandler.Instance.LastError; }
        }

        public int SeitenAnzahl
        {
            get { return AnzahlVsProSeite; }
            set { AnzahlVsProSeite = value; }
        }

        /// <summary>Number of variants shown.</summary>
        public int VsAnzahl
        {
            get { return GetNumberOfDisplayedItems(); }
        }

        /// <summary>Tolerance setting back to the stored one.</summary>
        public void SetDefaultToleranz()
        {
            VisibleToleranz = IniObj.Instance.IsToleranz;
        }

        /// <summary>Sets the tolerance and filters the shown variants again.</summary>
        public void SetVisibleToleranz(bool toleranz)
        {
            VisibleToleranz = toleranz;
            UnetitesListFilter(toleranz);
        }

        /// <summary>False when the calculation failed.</summary>
        public bool AlleVsBerechnen(ModuleAreaList areas, List<Products_PVInvGridConn> inverters, FormMessage message)
        {
            ErrorHandler.Instance.LastError = null;
            ClearDisplayedList();
            return ListFilter(areas, inverters, message);
        }

        /// <summary>Variants von to bis (1-based, inclusive).</summary>
        public List<AutomaticPvSystem> Vergleichen(int von, int bis)
        {
            return GetD3Elements(von, bis);
        }
    }
}
