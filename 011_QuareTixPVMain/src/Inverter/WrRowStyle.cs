using QuareTix.PV.Main.Inverter.Editing;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Row style tag of an inverter header row: the editor of the row's <see cref="WrObj"/>
    /// under the names the header grid uses.
    /// </summary>
    class WrRowStyle : WrObjEditor
    {
        public WrRowStyle(WrObj wr)
            : base(wr)
        {
        }

        /// <summary>Adds a copy of the row's inverter to the system.</summary>
        public void DuplicateIn(PvSystem pvSystem)
        {
            CopyTo(pvSystem);
        }

        /// <summary>False, and no change, unless the text is a whole number from 1 to 10000.</summary>
        public bool TrySetHaeufigkeit(string text)
        {
            return SetHaeufigkeit(text);
        }
    }
}
