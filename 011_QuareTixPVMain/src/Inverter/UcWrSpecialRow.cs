using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Row below an inverter with parallel operation or a special design rule: the operating
    /// mode choice and the link to the rule document.
    /// </summary>
    class UcWrSpecialRow : ParallelTableDecorator
    {
        public UcWrSpecialRow(VerschaltungsListe liste, ModuleAreaList areas)
            : base(liste, areas)
        {
        }

        public void LoadWr(WrObj wr, bool hasParallelbetrieb, bool hasSpecialRule, IVerschaltungsContainer container)
        {
            InitParallelTable(wr, hasParallelbetrieb, hasSpecialRule, container);
        }
    }
}
