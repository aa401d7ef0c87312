using Infragistics.Win.Misc;

namespace QuareTix.PV.Main.WorkflowManager
{
    /// <summary>A step button of the step bar and whether its step is offered (UcBtnPanel).</summary>
    public class MyButton
    {
        public UltraButton Button { get; set; }

        public bool IsEnabled { get; set; }
    }
}
