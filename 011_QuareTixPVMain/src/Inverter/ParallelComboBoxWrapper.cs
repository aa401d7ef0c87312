using System.Collections.Generic;
using QuareTix.PV.Main.Inverter.Parallelschaltung;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Column tag of the operating mode combo box: the parallel entries of an inverter as texts,
    /// the entry an inverter uses now, and taking over a chosen entry.
    /// </summary>
    class ParallelComboBoxWrapper : ParallelEintragErzeuger
    {
        public ParallelComboBoxWrapper(int mppCount, int areaCount, InverterWrapper.Parallelbetrieb parallelMode)
            : base(areaCount, mppCount, parallelMode)
        {
        }

        public List<string> GetAuswahlListe()
        {
            return GetEintraegeAlsText();
        }

        public int GetCurrentSelectionIndex(WrObj wr)
        {
            return GetInverterBoxIndex(wr);
        }

        /// <summary>False when the inverter already uses that entry.</summary>
        public bool ChangeParallelSelectionIndex(WrObj wr, int index)
        {
            return UebernehmeEintrag(wr, index);
        }
    }
}
