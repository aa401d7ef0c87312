using System.Drawing;

namespace QuareTix.PV.Main.PvField
{
    /// <summary>
    /// The roof plan picture of a module area for the report (PresentationPresenter), under the
    /// names the report calls: drawn by RoofGraf.
    /// </summary>
    class RoofPlan : RoofGraf
    {
        public RoofPlan(string tempFileName)
            : base(tempFileName)
        {
        }

        public Bitmap DrawRoofPlan(ModuleArea area)
        {
            return CreateRoofGraph(area);
        }
    }
}
