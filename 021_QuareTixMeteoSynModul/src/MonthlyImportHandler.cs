/*
 * Forms a chain-of-responsibility base in which each handler stores a successor.
 * DWdImportHandler's HandleRequest prints its own class name to the console.
 */
namespace QuareTix.MeteoSynModul
{
    using System.Reflection;

    public abstract class MonthlyImportHandler
    {
        private IMonthlyImportHandler _successor;

        public abstract void HandleRequest(string filename);

        public void SetSuccessor(IMonthlyImportHandler successor)
        {
            this._successor = successor;
        }
    }

    public class DWdImportHandler : MonthlyImportHandler, IMonthlyImportHandler
    {
        public override void HandleRequest(string filename)
        {
            // ReflectedType here is DWdImportHandler, so the line prints "DWdImportHandler".
            System.Console.WriteLine((MethodBase.GetCurrentMethod().ReflectedType).Name);
        }
    }
}
