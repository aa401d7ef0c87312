/*
 * Saves the economy values to XML before opening the economy dialog. Only when the dialog returns
 * 0 are the values reloaded and the results recalculated; any other code leaves them untouched.
 */
namespace QuareTix.PV.Main.EconomyPVSOL
{
    public class EconomyPresenter
    {
        // ReSharper disable once InconsistentNaming
        private readonly EconomyController Controller;

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public EconomyPresenter()
        {
            Controller = new EconomyController();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void ShowInputView()
        {
            Controller.SaveXMLValues();

            int result = new PvsolWrapper().ShowEconomyDialog();
            if (result != 0)
                return;

            Controller.LoadXMLValues();
            Controller.CalculateResults();
        }
    }
}
