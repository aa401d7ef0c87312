using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// MPP tracker row of the wiring table: check icon, strings, modules in series and the
    /// wiring choice.
    /// </summary>
    class UcMpp : ManuelleEingabe
    {
        public UcMpp(VerschaltungsListe liste, ModuleAreaList areas)
            : base(liste, areas)
        {
        }

        public void LoadMpp(MPPTracker mpp, WrObj wr, PvSystem system, IVerschaltungsContainer container)
        {
            PrepareVerschaltung(mpp, wr, system, container);
        }

        /// <summary>Refreshes the check icon after a change of the wiring.</summary>
        public void LoadPruefung()
        {
            EinVSinGridMP();
        }
    }
}
