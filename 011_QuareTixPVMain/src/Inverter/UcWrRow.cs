using PVSOLpremium.Klassen;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Inverter row of the wiring table: check icon, count, maker, inverter and the edit, copy
    /// and delete buttons.
    /// </summary>
    class UcWrRow : WrHeaderGrid
    {
        public UcWrRow(VerschaltungsListe liste, ModuleAreaList areas)
            : base(liste, areas)
        {
        }

        /// <summary>Refreshes the check icon after a change of the wiring.</summary>
        public void LoadPruefung()
        {
            UpdateStatus();
        }
    }
}
