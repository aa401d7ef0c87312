using QuareTix.PV.Main.Authorization;
using QuareTix.PV.Main.Project;

namespace QuareTix.PV.Main.Plan
{
    /// <summary>
    /// The plant type shown in the circuit plan's title block (the project type selection under
    /// the name the plan uses).
    /// </summary>
    class WRInfoValidator : SystemAndEconomySelect
    {
        public ProjectType GetSelectedWRInfo()
        {
            return SelectedProjectType;
        }
    }
}
