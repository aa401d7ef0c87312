using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Head row of the wiring table: the check icon of the wiring's module areas and its name.
    /// </summary>
    class UcHeaderVerschaltung : CancelBackgroundThreadAsyncObserver
    {
        public UcHeaderVerschaltung(VerschaltungsListe liste, ModuleAreaList areas)
            : base(liste, areas)
        {
        }

        public void AddItems(ModuleAreaList areas, PvSystem system)
        {
            InitTable(areas, system);
        }

        /// <summary>Refreshes the check icon after a change of the wiring.</summary>
        public void LoadPruefung()
        {
            UpdateValuesForDisplay();
        }
    }
}
